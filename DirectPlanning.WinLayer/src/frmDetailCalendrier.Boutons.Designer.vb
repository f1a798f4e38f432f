Partial Class frmDetailCalendrier
    Inherits frmAdvDetailRoot

    Public WithEvents btn_HoraireX6 As System.Windows.Forms.Button
    Public WithEvents btn_HoraireX5 As System.Windows.Forms.Button
    Public WithEvents btn_HoraireX4 As System.Windows.Forms.Button
    Public WithEvents btn_HoraireX3 As System.Windows.Forms.Button
    Public WithEvents btn_HoraireX2 As System.Windows.Forms.Button
    Public WithEvents btn_HoraireX1 As System.Windows.Forms.Button
    Public WithEvents btn_HoraireX0 As System.Windows.Forms.Button
    Public WithEvents btn_Action6 As System.Windows.Forms.Button
    Public WithEvents btn_Action5 As System.Windows.Forms.Button
    Public WithEvents btn_Action4 As System.Windows.Forms.Button
    Public WithEvents btn_Action3 As System.Windows.Forms.Button
    Public WithEvents btn_Action2 As System.Windows.Forms.Button
    Public WithEvents btn_Action1 As System.Windows.Forms.Button
    Public WithEvents btn_Action0 As System.Windows.Forms.Button
    Public WithEvents btn_Action_SemaineType1 As System.Windows.Forms.Button

End Class
