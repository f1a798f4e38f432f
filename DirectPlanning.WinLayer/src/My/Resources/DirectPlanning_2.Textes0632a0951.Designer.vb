Namespace My.Resources

    Partial Friend Class DirectPlanning_2

        Friend Shared ReadOnly Property __0632() As String
            Get
                Return ResourceManager.GetString("_#0632", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0633() As String
            Get
                Return ResourceManager.GetString("_#0633", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0634() As String
            Get
                Return ResourceManager.GetString("_#0634", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0635() As String
            Get
                Return ResourceManager.GetString("_#0635", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0636() As String
            Get
                Return ResourceManager.GetString("_#0636", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0637() As String
            Get
                Return ResourceManager.GetString("_#0637", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0638() As String
            Get
                Return ResourceManager.GetString("_#0638", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0639() As String
            Get
                Return ResourceManager.GetString("_#0639", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0640() As String
            Get
                Return ResourceManager.GetString("_#0640", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0641() As String
            Get
                Return ResourceManager.GetString("_#0641", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0642() As String
            Get
                Return ResourceManager.GetString("_#0642", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0643() As String
            Get
                Return ResourceManager.GetString("_#0643", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0644() As String
            Get
                Return ResourceManager.GetString("_#0644", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0645() As String
            Get
                Return ResourceManager.GetString("_#0645", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0646() As String
            Get
                Return ResourceManager.GetString("_#0646", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0647() As String
            Get
                Return ResourceManager.GetString("_#0647", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0648() As String
            Get
                Return ResourceManager.GetString("_#0648", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0649() As String
            Get
                Return ResourceManager.GetString("_#0649", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0650() As String
            Get
                Return ResourceManager.GetString("_#0650", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0651() As String
            Get
                Return ResourceManager.GetString("_#0651", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0652() As String
            Get
                Return ResourceManager.GetString("_#0652", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0653() As String
            Get
                Return ResourceManager.GetString("_#0653", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0654() As String
            Get
                Return ResourceManager.GetString("_#0654", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0655() As String
            Get
                Return ResourceManager.GetString("_#0655", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0656() As String
            Get
                Return ResourceManager.GetString("_#0656", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0657() As String
            Get
                Return ResourceManager.GetString("_#0657", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0658() As String
            Get
                Return ResourceManager.GetString("_#0658", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0659() As String
            Get
                Return ResourceManager.GetString("_#0659", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0660() As String
            Get
                Return ResourceManager.GetString("_#0660", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0661() As String
            Get
                Return ResourceManager.GetString("_#0661", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0662() As String
            Get
                Return ResourceManager.GetString("_#0662", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0663() As String
            Get
                Return ResourceManager.GetString("_#0663", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0664() As String
            Get
                Return ResourceManager.GetString("_#0664", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0665() As String
            Get
                Return ResourceManager.GetString("_#0665", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0666() As String
            Get
                Return ResourceManager.GetString("_#0666", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0667() As String
            Get
                Return ResourceManager.GetString("_#0667", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0668() As String
            Get
                Return ResourceManager.GetString("_#0668", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0669() As String
            Get
                Return ResourceManager.GetString("_#0669", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0670() As String
            Get
                Return ResourceManager.GetString("_#0670", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0671() As String
            Get
                Return ResourceManager.GetString("_#0671", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0672() As String
            Get
                Return ResourceManager.GetString("_#0672", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0673() As String
            Get
                Return ResourceManager.GetString("_#0673", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0674() As String
            Get
                Return ResourceManager.GetString("_#0674", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0675() As String
            Get
                Return ResourceManager.GetString("_#0675", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0676() As String
            Get
                Return ResourceManager.GetString("_#0676", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0677() As String
            Get
                Return ResourceManager.GetString("_#0677", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0678() As String
            Get
                Return ResourceManager.GetString("_#0678", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0679() As String
            Get
                Return ResourceManager.GetString("_#0679", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0680() As String
            Get
                Return ResourceManager.GetString("_#0680", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0681() As String
            Get
                Return ResourceManager.GetString("_#0681", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0682() As String
            Get
                Return ResourceManager.GetString("_#0682", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0683() As String
            Get
                Return ResourceManager.GetString("_#0683", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0684() As String
            Get
                Return ResourceManager.GetString("_#0684", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0685() As String
            Get
                Return ResourceManager.GetString("_#0685", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0686() As String
            Get
                Return ResourceManager.GetString("_#0686", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0687() As String
            Get
                Return ResourceManager.GetString("_#0687", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0688() As String
            Get
                Return ResourceManager.GetString("_#0688", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0689() As String
            Get
                Return ResourceManager.GetString("_#0689", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0690() As String
            Get
                Return ResourceManager.GetString("_#0690", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0691() As String
            Get
                Return ResourceManager.GetString("_#0691", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0692() As String
            Get
                Return ResourceManager.GetString("_#0692", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0693() As String
            Get
                Return ResourceManager.GetString("_#0693", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0694() As String
            Get
                Return ResourceManager.GetString("_#0694", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0695() As String
            Get
                Return ResourceManager.GetString("_#0695", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0696() As String
            Get
                Return ResourceManager.GetString("_#0696", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0697() As String
            Get
                Return ResourceManager.GetString("_#0697", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0698() As String
            Get
                Return ResourceManager.GetString("_#0698", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0699() As String
            Get
                Return ResourceManager.GetString("_#0699", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0700() As String
            Get
                Return ResourceManager.GetString("_#0700", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0701() As String
            Get
                Return ResourceManager.GetString("_#0701", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0702() As String
            Get
                Return ResourceManager.GetString("_#0702", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0703() As String
            Get
                Return ResourceManager.GetString("_#0703", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0704() As String
            Get
                Return ResourceManager.GetString("_#0704", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0705() As String
            Get
                Return ResourceManager.GetString("_#0705", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0706() As String
            Get
                Return ResourceManager.GetString("_#0706", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0707() As String
            Get
                Return ResourceManager.GetString("_#0707", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0708() As String
            Get
                Return ResourceManager.GetString("_#0708", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0709() As String
            Get
                Return ResourceManager.GetString("_#0709", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0710() As String
            Get
                Return ResourceManager.GetString("_#0710", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0711() As String
            Get
                Return ResourceManager.GetString("_#0711", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0712() As String
            Get
                Return ResourceManager.GetString("_#0712", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0713() As String
            Get
                Return ResourceManager.GetString("_#0713", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0714() As String
            Get
                Return ResourceManager.GetString("_#0714", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0715() As String
            Get
                Return ResourceManager.GetString("_#0715", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0716() As String
            Get
                Return ResourceManager.GetString("_#0716", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0717() As String
            Get
                Return ResourceManager.GetString("_#0717", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0718() As String
            Get
                Return ResourceManager.GetString("_#0718", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0719() As String
            Get
                Return ResourceManager.GetString("_#0719", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0720() As String
            Get
                Return ResourceManager.GetString("_#0720", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0721() As String
            Get
                Return ResourceManager.GetString("_#0721", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0722() As String
            Get
                Return ResourceManager.GetString("_#0722", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0723() As String
            Get
                Return ResourceManager.GetString("_#0723", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0724() As String
            Get
                Return ResourceManager.GetString("_#0724", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0725() As String
            Get
                Return ResourceManager.GetString("_#0725", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0726() As String
            Get
                Return ResourceManager.GetString("_#0726", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0727() As String
            Get
                Return ResourceManager.GetString("_#0727", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0728() As String
            Get
                Return ResourceManager.GetString("_#0728", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0729() As String
            Get
                Return ResourceManager.GetString("_#0729", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0730() As String
            Get
                Return ResourceManager.GetString("_#0730", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0731() As String
            Get
                Return ResourceManager.GetString("_#0731", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0732() As String
            Get
                Return ResourceManager.GetString("_#0732", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0733() As String
            Get
                Return ResourceManager.GetString("_#0733", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0734() As String
            Get
                Return ResourceManager.GetString("_#0734", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0735() As String
            Get
                Return ResourceManager.GetString("_#0735", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0736() As String
            Get
                Return ResourceManager.GetString("_#0736", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0737() As String
            Get
                Return ResourceManager.GetString("_#0737", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0738() As String
            Get
                Return ResourceManager.GetString("_#0738", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0739() As String
            Get
                Return ResourceManager.GetString("_#0739", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0740() As String
            Get
                Return ResourceManager.GetString("_#0740", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0741() As String
            Get
                Return ResourceManager.GetString("_#0741", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0742() As String
            Get
                Return ResourceManager.GetString("_#0742", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0743() As String
            Get
                Return ResourceManager.GetString("_#0743", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0744() As String
            Get
                Return ResourceManager.GetString("_#0744", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0745() As String
            Get
                Return ResourceManager.GetString("_#0745", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0746() As String
            Get
                Return ResourceManager.GetString("_#0746", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0747() As String
            Get
                Return ResourceManager.GetString("_#0747", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0748() As String
            Get
                Return ResourceManager.GetString("_#0748", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0749() As String
            Get
                Return ResourceManager.GetString("_#0749", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0750() As String
            Get
                Return ResourceManager.GetString("_#0750", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0751() As String
            Get
                Return ResourceManager.GetString("_#0751", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0752() As String
            Get
                Return ResourceManager.GetString("_#0752", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0753() As String
            Get
                Return ResourceManager.GetString("_#0753", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0754() As String
            Get
                Return ResourceManager.GetString("_#0754", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0755() As String
            Get
                Return ResourceManager.GetString("_#0755", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0756() As String
            Get
                Return ResourceManager.GetString("_#0756", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0757() As String
            Get
                Return ResourceManager.GetString("_#0757", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0758() As String
            Get
                Return ResourceManager.GetString("_#0758", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0759() As String
            Get
                Return ResourceManager.GetString("_#0759", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0760() As String
            Get
                Return ResourceManager.GetString("_#0760", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0761() As String
            Get
                Return ResourceManager.GetString("_#0761", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0762() As String
            Get
                Return ResourceManager.GetString("_#0762", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0763() As String
            Get
                Return ResourceManager.GetString("_#0763", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0764() As String
            Get
                Return ResourceManager.GetString("_#0764", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0765() As String
            Get
                Return ResourceManager.GetString("_#0765", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0766() As String
            Get
                Return ResourceManager.GetString("_#0766", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0767() As String
            Get
                Return ResourceManager.GetString("_#0767", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0768() As String
            Get
                Return ResourceManager.GetString("_#0768", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0769() As String
            Get
                Return ResourceManager.GetString("_#0769", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0770() As String
            Get
                Return ResourceManager.GetString("_#0770", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0771() As String
            Get
                Return ResourceManager.GetString("_#0771", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0772() As String
            Get
                Return ResourceManager.GetString("_#0772", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0773() As String
            Get
                Return ResourceManager.GetString("_#0773", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0774() As String
            Get
                Return ResourceManager.GetString("_#0774", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0775() As String
            Get
                Return ResourceManager.GetString("_#0775", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0776() As String
            Get
                Return ResourceManager.GetString("_#0776", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0777() As String
            Get
                Return ResourceManager.GetString("_#0777", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0778() As String
            Get
                Return ResourceManager.GetString("_#0778", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0779() As String
            Get
                Return ResourceManager.GetString("_#0779", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0780() As String
            Get
                Return ResourceManager.GetString("_#0780", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0781() As String
            Get
                Return ResourceManager.GetString("_#0781", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0782() As String
            Get
                Return ResourceManager.GetString("_#0782", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0783() As String
            Get
                Return ResourceManager.GetString("_#0783", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0784() As String
            Get
                Return ResourceManager.GetString("_#0784", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0785() As String
            Get
                Return ResourceManager.GetString("_#0785", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0786() As String
            Get
                Return ResourceManager.GetString("_#0786", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0787() As String
            Get
                Return ResourceManager.GetString("_#0787", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0788() As String
            Get
                Return ResourceManager.GetString("_#0788", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0789() As String
            Get
                Return ResourceManager.GetString("_#0789", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0790() As String
            Get
                Return ResourceManager.GetString("_#0790", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0791() As String
            Get
                Return ResourceManager.GetString("_#0791", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0792() As String
            Get
                Return ResourceManager.GetString("_#0792", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0793() As String
            Get
                Return ResourceManager.GetString("_#0793", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0794() As String
            Get
                Return ResourceManager.GetString("_#0794", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0795() As String
            Get
                Return ResourceManager.GetString("_#0795", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0796() As String
            Get
                Return ResourceManager.GetString("_#0796", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0797() As String
            Get
                Return ResourceManager.GetString("_#0797", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0798() As String
            Get
                Return ResourceManager.GetString("_#0798", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0799() As String
            Get
                Return ResourceManager.GetString("_#0799", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0800() As String
            Get
                Return ResourceManager.GetString("_#0800", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0801() As String
            Get
                Return ResourceManager.GetString("_#0801", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0802() As String
            Get
                Return ResourceManager.GetString("_#0802", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0803() As String
            Get
                Return ResourceManager.GetString("_#0803", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0804() As String
            Get
                Return ResourceManager.GetString("_#0804", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0805() As String
            Get
                Return ResourceManager.GetString("_#0805", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0806() As String
            Get
                Return ResourceManager.GetString("_#0806", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0807() As String
            Get
                Return ResourceManager.GetString("_#0807", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0808() As String
            Get
                Return ResourceManager.GetString("_#0808", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0809() As String
            Get
                Return ResourceManager.GetString("_#0809", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0810() As String
            Get
                Return ResourceManager.GetString("_#0810", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0811() As String
            Get
                Return ResourceManager.GetString("_#0811", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0812() As String
            Get
                Return ResourceManager.GetString("_#0812", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0813() As String
            Get
                Return ResourceManager.GetString("_#0813", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0814() As String
            Get
                Return ResourceManager.GetString("_#0814", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0815() As String
            Get
                Return ResourceManager.GetString("_#0815", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0816() As String
            Get
                Return ResourceManager.GetString("_#0816", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0817() As String
            Get
                Return ResourceManager.GetString("_#0817", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0818() As String
            Get
                Return ResourceManager.GetString("_#0818", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0819() As String
            Get
                Return ResourceManager.GetString("_#0819", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0820() As String
            Get
                Return ResourceManager.GetString("_#0820", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0821() As String
            Get
                Return ResourceManager.GetString("_#0821", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0822() As String
            Get
                Return ResourceManager.GetString("_#0822", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0823() As String
            Get
                Return ResourceManager.GetString("_#0823", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0824() As String
            Get
                Return ResourceManager.GetString("_#0824", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0825() As String
            Get
                Return ResourceManager.GetString("_#0825", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0826() As String
            Get
                Return ResourceManager.GetString("_#0826", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0827() As String
            Get
                Return ResourceManager.GetString("_#0827", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0828() As String
            Get
                Return ResourceManager.GetString("_#0828", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0829() As String
            Get
                Return ResourceManager.GetString("_#0829", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0830() As String
            Get
                Return ResourceManager.GetString("_#0830", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0831() As String
            Get
                Return ResourceManager.GetString("_#0831", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0832() As String
            Get
                Return ResourceManager.GetString("_#0832", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0833() As String
            Get
                Return ResourceManager.GetString("_#0833", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0834() As String
            Get
                Return ResourceManager.GetString("_#0834", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0835() As String
            Get
                Return ResourceManager.GetString("_#0835", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0836() As String
            Get
                Return ResourceManager.GetString("_#0836", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0837() As String
            Get
                Return ResourceManager.GetString("_#0837", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0838() As String
            Get
                Return ResourceManager.GetString("_#0838", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0839() As String
            Get
                Return ResourceManager.GetString("_#0839", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0840() As String
            Get
                Return ResourceManager.GetString("_#0840", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0841() As String
            Get
                Return ResourceManager.GetString("_#0841", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0842() As String
            Get
                Return ResourceManager.GetString("_#0842", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0843() As String
            Get
                Return ResourceManager.GetString("_#0843", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0844() As String
            Get
                Return ResourceManager.GetString("_#0844", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0845() As String
            Get
                Return ResourceManager.GetString("_#0845", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0846() As String
            Get
                Return ResourceManager.GetString("_#0846", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0847() As String
            Get
                Return ResourceManager.GetString("_#0847", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0848() As String
            Get
                Return ResourceManager.GetString("_#0848", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0849() As String
            Get
                Return ResourceManager.GetString("_#0849", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0850() As String
            Get
                Return ResourceManager.GetString("_#0850", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0851() As String
            Get
                Return ResourceManager.GetString("_#0851", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0852() As String
            Get
                Return ResourceManager.GetString("_#0852", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0853() As String
            Get
                Return ResourceManager.GetString("_#0853", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0854() As String
            Get
                Return ResourceManager.GetString("_#0854", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0855() As String
            Get
                Return ResourceManager.GetString("_#0855", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0856() As String
            Get
                Return ResourceManager.GetString("_#0856", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0857() As String
            Get
                Return ResourceManager.GetString("_#0857", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0858() As String
            Get
                Return ResourceManager.GetString("_#0858", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0859() As String
            Get
                Return ResourceManager.GetString("_#0859", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0860() As String
            Get
                Return ResourceManager.GetString("_#0860", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0861() As String
            Get
                Return ResourceManager.GetString("_#0861", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0862() As String
            Get
                Return ResourceManager.GetString("_#0862", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0863() As String
            Get
                Return ResourceManager.GetString("_#0863", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0864() As String
            Get
                Return ResourceManager.GetString("_#0864", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0865() As String
            Get
                Return ResourceManager.GetString("_#0865", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0866() As String
            Get
                Return ResourceManager.GetString("_#0866", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0867() As String
            Get
                Return ResourceManager.GetString("_#0867", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0868() As String
            Get
                Return ResourceManager.GetString("_#0868", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0869() As String
            Get
                Return ResourceManager.GetString("_#0869", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0870() As String
            Get
                Return ResourceManager.GetString("_#0870", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0871() As String
            Get
                Return ResourceManager.GetString("_#0871", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0872() As String
            Get
                Return ResourceManager.GetString("_#0872", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0873() As String
            Get
                Return ResourceManager.GetString("_#0873", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0874() As String
            Get
                Return ResourceManager.GetString("_#0874", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0875() As String
            Get
                Return ResourceManager.GetString("_#0875", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0876() As String
            Get
                Return ResourceManager.GetString("_#0876", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0877() As String
            Get
                Return ResourceManager.GetString("_#0877", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0878() As String
            Get
                Return ResourceManager.GetString("_#0878", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0879() As String
            Get
                Return ResourceManager.GetString("_#0879", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0880() As String
            Get
                Return ResourceManager.GetString("_#0880", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0881() As String
            Get
                Return ResourceManager.GetString("_#0881", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0882() As String
            Get
                Return ResourceManager.GetString("_#0882", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0883() As String
            Get
                Return ResourceManager.GetString("_#0883", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0884() As String
            Get
                Return ResourceManager.GetString("_#0884", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0885() As String
            Get
                Return ResourceManager.GetString("_#0885", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0886() As String
            Get
                Return ResourceManager.GetString("_#0886", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0887() As String
            Get
                Return ResourceManager.GetString("_#0887", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0888() As String
            Get
                Return ResourceManager.GetString("_#0888", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0889() As String
            Get
                Return ResourceManager.GetString("_#0889", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0890() As String
            Get
                Return ResourceManager.GetString("_#0890", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0891() As String
            Get
                Return ResourceManager.GetString("_#0891", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0892() As String
            Get
                Return ResourceManager.GetString("_#0892", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0893() As String
            Get
                Return ResourceManager.GetString("_#0893", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0894() As String
            Get
                Return ResourceManager.GetString("_#0894", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0895() As String
            Get
                Return ResourceManager.GetString("_#0895", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0896() As String
            Get
                Return ResourceManager.GetString("_#0896", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0897() As String
            Get
                Return ResourceManager.GetString("_#0897", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0898() As String
            Get
                Return ResourceManager.GetString("_#0898", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0899() As String
            Get
                Return ResourceManager.GetString("_#0899", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0900() As String
            Get
                Return ResourceManager.GetString("_#0900", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0901() As String
            Get
                Return ResourceManager.GetString("_#0901", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0902() As String
            Get
                Return ResourceManager.GetString("_#0902", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0903() As String
            Get
                Return ResourceManager.GetString("_#0903", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0904() As String
            Get
                Return ResourceManager.GetString("_#0904", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0905() As String
            Get
                Return ResourceManager.GetString("_#0905", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0906() As String
            Get
                Return ResourceManager.GetString("_#0906", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0907() As String
            Get
                Return ResourceManager.GetString("_#0907", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0908() As String
            Get
                Return ResourceManager.GetString("_#0908", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0909() As String
            Get
                Return ResourceManager.GetString("_#0909", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0910() As String
            Get
                Return ResourceManager.GetString("_#0910", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0911() As String
            Get
                Return ResourceManager.GetString("_#0911", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0912() As String
            Get
                Return ResourceManager.GetString("_#0912", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0913() As String
            Get
                Return ResourceManager.GetString("_#0913", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0914() As String
            Get
                Return ResourceManager.GetString("_#0914", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0915() As String
            Get
                Return ResourceManager.GetString("_#0915", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0916() As String
            Get
                Return ResourceManager.GetString("_#0916", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0917() As String
            Get
                Return ResourceManager.GetString("_#0917", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0918() As String
            Get
                Return ResourceManager.GetString("_#0918", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0919() As String
            Get
                Return ResourceManager.GetString("_#0919", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0920() As String
            Get
                Return ResourceManager.GetString("_#0920", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0921() As String
            Get
                Return ResourceManager.GetString("_#0921", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0922() As String
            Get
                Return ResourceManager.GetString("_#0922", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0923() As String
            Get
                Return ResourceManager.GetString("_#0923", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0924() As String
            Get
                Return ResourceManager.GetString("_#0924", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0925() As String
            Get
                Return ResourceManager.GetString("_#0925", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0926() As String
            Get
                Return ResourceManager.GetString("_#0926", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0927() As String
            Get
                Return ResourceManager.GetString("_#0927", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0928() As String
            Get
                Return ResourceManager.GetString("_#0928", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0929() As String
            Get
                Return ResourceManager.GetString("_#0929", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0930() As String
            Get
                Return ResourceManager.GetString("_#0930", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0931() As String
            Get
                Return ResourceManager.GetString("_#0931", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0932() As String
            Get
                Return ResourceManager.GetString("_#0932", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0933() As String
            Get
                Return ResourceManager.GetString("_#0933", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0934() As String
            Get
                Return ResourceManager.GetString("_#0934", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0935() As String
            Get
                Return ResourceManager.GetString("_#0935", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0936() As String
            Get
                Return ResourceManager.GetString("_#0936", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0937() As String
            Get
                Return ResourceManager.GetString("_#0937", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0938() As String
            Get
                Return ResourceManager.GetString("_#0938", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0939() As String
            Get
                Return ResourceManager.GetString("_#0939", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0940() As String
            Get
                Return ResourceManager.GetString("_#0940", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0941() As String
            Get
                Return ResourceManager.GetString("_#0941", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0942() As String
            Get
                Return ResourceManager.GetString("_#0942", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0943() As String
            Get
                Return ResourceManager.GetString("_#0943", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0944() As String
            Get
                Return ResourceManager.GetString("_#0944", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0945() As String
            Get
                Return ResourceManager.GetString("_#0945", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0946() As String
            Get
                Return ResourceManager.GetString("_#0946", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0947() As String
            Get
                Return ResourceManager.GetString("_#0947", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0948() As String
            Get
                Return ResourceManager.GetString("_#0948", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0949() As String
            Get
                Return ResourceManager.GetString("_#0949", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0950() As String
            Get
                Return ResourceManager.GetString("_#0950", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0951() As String
            Get
                Return ResourceManager.GetString("_#0951", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
