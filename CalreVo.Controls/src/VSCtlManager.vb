Imports System.Drawing.Printing

''' <summary>
''' Prints the data boxes of a panel as they are laid out on screen: for each visible input box
''' (VSBaseBox: VSTextBox, VSDateTimeBox...) its caption and its framed value, and the text of each
''' visible label, the containers being walked through.
''' </summary>
Public Class VSCtlManager

    ''' <summary>
    ''' Prints the boxes and labels of p_oControles, each at its position offset by p_oOrigine.
    ''' </summary>
    Public Sub Imprimer_Controles_DataBox(ByVal e As PrintPageEventArgs, ByVal p_oControles As Control.ControlCollection, ByVal p_oOrigine As Point)
        For Each oControle As Control In p_oControles
            If Not oControle.Visible Then Continue For
            Dim oPosition As New Point(p_oOrigine.X + oControle.Left, p_oOrigine.Y + oControle.Top)

            If TypeOf oControle Is VSBaseBox Then
                f_Imprimer_Boite(e.Graphics, CType(oControle, VSBaseBox), oPosition)
            ElseIf TypeOf oControle Is Label Then
                Using oPinceau As New SolidBrush(oControle.ForeColor)
                    e.Graphics.DrawString(oControle.Text, oControle.Font, oPinceau, New RectangleF(oPosition.X, oPosition.Y, oControle.Width, oControle.Height))
                End Using
            ElseIf oControle.HasChildren AndAlso Not TypeOf oControle Is DataGrid AndAlso Not TypeOf oControle Is DataGridView Then
                Imprimer_Controles_DataBox(e, oControle.Controls, New Point(oPosition.X + oControle.DisplayRectangle.X, oPosition.Y + oControle.DisplayRectangle.Y))
            End If
        Next
    End Sub

    ''' <summary>Caption at the left of the box, value framed where the box stands.</summary>
    Private Shared Sub f_Imprimer_Boite(ByVal p_oGraphique As Graphics, ByVal p_oBoite As VSBaseBox, ByVal p_oPosition As Point)
        Dim oZoneBoite As New Rectangle(p_oPosition.X + p_oBoite.TextBox1.Left, p_oPosition.Y + p_oBoite.TextBox1.Top, p_oBoite.TextBox1.Width, p_oBoite.TextBox1.Height)
        Dim oFormat As New StringFormat With {.LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
        p_oGraphique.DrawString(p_oBoite.LabelText, p_oBoite.LabelFont, Brushes.Black, New RectangleF(p_oPosition.X, oZoneBoite.Y, Math.Max(0, oZoneBoite.X - p_oPosition.X - 3), oZoneBoite.Height), oFormat)
        p_oGraphique.DrawRectangle(Pens.Gray, oZoneBoite)
        Select Case p_oBoite.TextBox1.TextAlign
            Case HorizontalAlignment.Right : oFormat.Alignment = StringAlignment.Far
            Case HorizontalAlignment.Center : oFormat.Alignment = StringAlignment.Center
        End Select
        p_oGraphique.DrawString(p_oBoite.TextBox1.Text, p_oBoite.TextBox1.Font, Brushes.Black, New RectangleF(oZoneBoite.X + 2, oZoneBoite.Y, oZoneBoite.Width - 4, oZoneBoite.Height), oFormat)
    End Sub

End Class
