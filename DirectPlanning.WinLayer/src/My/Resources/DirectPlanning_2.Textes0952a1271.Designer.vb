Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    Partial Friend Class DirectPlanning_2

        Friend Shared ReadOnly Property __0952() As String
            Get
                Return ResourceManager.GetString("_#0952", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0953() As String
            Get
                Return ResourceManager.GetString("_#0953", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0954() As String
            Get
                Return ResourceManager.GetString("_#0954", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0955() As String
            Get
                Return ResourceManager.GetString("_#0955", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0956() As String
            Get
                Return ResourceManager.GetString("_#0956", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0957() As String
            Get
                Return ResourceManager.GetString("_#0957", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0958() As String
            Get
                Return ResourceManager.GetString("_#0958", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0959() As String
            Get
                Return ResourceManager.GetString("_#0959", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0960() As String
            Get
                Return ResourceManager.GetString("_#0960", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0961() As String
            Get
                Return ResourceManager.GetString("_#0961", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0962() As String
            Get
                Return ResourceManager.GetString("_#0962", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0963() As String
            Get
                Return ResourceManager.GetString("_#0963", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0964() As String
            Get
                Return ResourceManager.GetString("_#0964", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0965() As String
            Get
                Return ResourceManager.GetString("_#0965", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0966() As String
            Get
                Return ResourceManager.GetString("_#0966", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0967() As String
            Get
                Return ResourceManager.GetString("_#0967", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0968() As String
            Get
                Return ResourceManager.GetString("_#0968", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0969() As String
            Get
                Return ResourceManager.GetString("_#0969", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0970() As String
            Get
                Return ResourceManager.GetString("_#0970", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0971() As String
            Get
                Return ResourceManager.GetString("_#0971", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0972() As String
            Get
                Return ResourceManager.GetString("_#0972", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0973() As String
            Get
                Return ResourceManager.GetString("_#0973", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0974() As String
            Get
                Return ResourceManager.GetString("_#0974", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0975() As String
            Get
                Return ResourceManager.GetString("_#0975", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0976() As String
            Get
                Return ResourceManager.GetString("_#0976", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0977() As String
            Get
                Return ResourceManager.GetString("_#0977", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0978() As String
            Get
                Return ResourceManager.GetString("_#0978", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0979() As String
            Get
                Return ResourceManager.GetString("_#0979", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0980() As String
            Get
                Return ResourceManager.GetString("_#0980", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0981() As String
            Get
                Return ResourceManager.GetString("_#0981", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0982() As String
            Get
                Return ResourceManager.GetString("_#0982", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0983() As String
            Get
                Return ResourceManager.GetString("_#0983", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0984() As String
            Get
                Return ResourceManager.GetString("_#0984", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0985() As String
            Get
                Return ResourceManager.GetString("_#0985", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0986() As String
            Get
                Return ResourceManager.GetString("_#0986", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0987() As String
            Get
                Return ResourceManager.GetString("_#0987", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0988() As String
            Get
                Return ResourceManager.GetString("_#0988", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0989() As String
            Get
                Return ResourceManager.GetString("_#0989", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0990() As String
            Get
                Return ResourceManager.GetString("_#0990", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0991() As String
            Get
                Return ResourceManager.GetString("_#0991", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0992() As String
            Get
                Return ResourceManager.GetString("_#0992", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0993() As String
            Get
                Return ResourceManager.GetString("_#0993", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0994() As String
            Get
                Return ResourceManager.GetString("_#0994", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0995() As String
            Get
                Return ResourceManager.GetString("_#0995", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0996() As String
            Get
                Return ResourceManager.GetString("_#0996", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0997() As String
            Get
                Return ResourceManager.GetString("_#0997", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0998() As String
            Get
                Return ResourceManager.GetString("_#0998", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __0999() As String
            Get
                Return ResourceManager.GetString("_#0999", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1000() As String
            Get
                Return ResourceManager.GetString("_#1000", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1001() As String
            Get
                Return ResourceManager.GetString("_#1001", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1002() As String
            Get
                Return ResourceManager.GetString("_#1002", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1003() As String
            Get
                Return ResourceManager.GetString("_#1003", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1004() As String
            Get
                Return ResourceManager.GetString("_#1004", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1005() As String
            Get
                Return ResourceManager.GetString("_#1005", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1006() As String
            Get
                Return ResourceManager.GetString("_#1006", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1007() As String
            Get
                Return ResourceManager.GetString("_#1007", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1008() As String
            Get
                Return ResourceManager.GetString("_#1008", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1009() As String
            Get
                Return ResourceManager.GetString("_#1009", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1010() As String
            Get
                Return ResourceManager.GetString("_#1010", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1011() As String
            Get
                Return ResourceManager.GetString("_#1011", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1012() As String
            Get
                Return ResourceManager.GetString("_#1012", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1013() As String
            Get
                Return ResourceManager.GetString("_#1013", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1014() As String
            Get
                Return ResourceManager.GetString("_#1014", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1015() As String
            Get
                Return ResourceManager.GetString("_#1015", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1016() As String
            Get
                Return ResourceManager.GetString("_#1016", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1017() As String
            Get
                Return ResourceManager.GetString("_#1017", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1018() As String
            Get
                Return ResourceManager.GetString("_#1018", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1019() As String
            Get
                Return ResourceManager.GetString("_#1019", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1020() As String
            Get
                Return ResourceManager.GetString("_#1020", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1021() As String
            Get
                Return ResourceManager.GetString("_#1021", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1022() As String
            Get
                Return ResourceManager.GetString("_#1022", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1023() As String
            Get
                Return ResourceManager.GetString("_#1023", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1024() As String
            Get
                Return ResourceManager.GetString("_#1024", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1025() As String
            Get
                Return ResourceManager.GetString("_#1025", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1026() As String
            Get
                Return ResourceManager.GetString("_#1026", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1027() As String
            Get
                Return ResourceManager.GetString("_#1027", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1028() As String
            Get
                Return ResourceManager.GetString("_#1028", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1029() As String
            Get
                Return ResourceManager.GetString("_#1029", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1030() As String
            Get
                Return ResourceManager.GetString("_#1030", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1031() As String
            Get
                Return ResourceManager.GetString("_#1031", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1032() As String
            Get
                Return ResourceManager.GetString("_#1032", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1033() As String
            Get
                Return ResourceManager.GetString("_#1033", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1034() As String
            Get
                Return ResourceManager.GetString("_#1034", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1035() As String
            Get
                Return ResourceManager.GetString("_#1035", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1036() As String
            Get
                Return ResourceManager.GetString("_#1036", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1037() As String
            Get
                Return ResourceManager.GetString("_#1037", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1038() As String
            Get
                Return ResourceManager.GetString("_#1038", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1039() As String
            Get
                Return ResourceManager.GetString("_#1039", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1040() As String
            Get
                Return ResourceManager.GetString("_#1040", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1041() As String
            Get
                Return ResourceManager.GetString("_#1041", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1042() As String
            Get
                Return ResourceManager.GetString("_#1042", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1043() As String
            Get
                Return ResourceManager.GetString("_#1043", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1044() As String
            Get
                Return ResourceManager.GetString("_#1044", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1045() As String
            Get
                Return ResourceManager.GetString("_#1045", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1046() As String
            Get
                Return ResourceManager.GetString("_#1046", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1047() As String
            Get
                Return ResourceManager.GetString("_#1047", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1048() As String
            Get
                Return ResourceManager.GetString("_#1048", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1049() As String
            Get
                Return ResourceManager.GetString("_#1049", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1050() As String
            Get
                Return ResourceManager.GetString("_#1050", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1051() As String
            Get
                Return ResourceManager.GetString("_#1051", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1052() As String
            Get
                Return ResourceManager.GetString("_#1052", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1053() As String
            Get
                Return ResourceManager.GetString("_#1053", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1054() As String
            Get
                Return ResourceManager.GetString("_#1054", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1055() As String
            Get
                Return ResourceManager.GetString("_#1055", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1056() As String
            Get
                Return ResourceManager.GetString("_#1056", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1057() As String
            Get
                Return ResourceManager.GetString("_#1057", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1058() As String
            Get
                Return ResourceManager.GetString("_#1058", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1059() As String
            Get
                Return ResourceManager.GetString("_#1059", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1060() As String
            Get
                Return ResourceManager.GetString("_#1060", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1061() As String
            Get
                Return ResourceManager.GetString("_#1061", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1062() As String
            Get
                Return ResourceManager.GetString("_#1062", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1063() As String
            Get
                Return ResourceManager.GetString("_#1063", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1064() As String
            Get
                Return ResourceManager.GetString("_#1064", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1065() As String
            Get
                Return ResourceManager.GetString("_#1065", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1066() As String
            Get
                Return ResourceManager.GetString("_#1066", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1067() As String
            Get
                Return ResourceManager.GetString("_#1067", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1068() As String
            Get
                Return ResourceManager.GetString("_#1068", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1069() As String
            Get
                Return ResourceManager.GetString("_#1069", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1070() As String
            Get
                Return ResourceManager.GetString("_#1070", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1071() As String
            Get
                Return ResourceManager.GetString("_#1071", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1072() As String
            Get
                Return ResourceManager.GetString("_#1072", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1073() As String
            Get
                Return ResourceManager.GetString("_#1073", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1074() As String
            Get
                Return ResourceManager.GetString("_#1074", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1075() As String
            Get
                Return ResourceManager.GetString("_#1075", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1076() As String
            Get
                Return ResourceManager.GetString("_#1076", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1077() As String
            Get
                Return ResourceManager.GetString("_#1077", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1078() As String
            Get
                Return ResourceManager.GetString("_#1078", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1079() As String
            Get
                Return ResourceManager.GetString("_#1079", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1080() As String
            Get
                Return ResourceManager.GetString("_#1080", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1081() As String
            Get
                Return ResourceManager.GetString("_#1081", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1082() As String
            Get
                Return ResourceManager.GetString("_#1082", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1083() As String
            Get
                Return ResourceManager.GetString("_#1083", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1084() As String
            Get
                Return ResourceManager.GetString("_#1084", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1085() As String
            Get
                Return ResourceManager.GetString("_#1085", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1086() As String
            Get
                Return ResourceManager.GetString("_#1086", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1087() As String
            Get
                Return ResourceManager.GetString("_#1087", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1088() As String
            Get
                Return ResourceManager.GetString("_#1088", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1089() As String
            Get
                Return ResourceManager.GetString("_#1089", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1090() As String
            Get
                Return ResourceManager.GetString("_#1090", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1091() As String
            Get
                Return ResourceManager.GetString("_#1091", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1092() As String
            Get
                Return ResourceManager.GetString("_#1092", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1093() As String
            Get
                Return ResourceManager.GetString("_#1093", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1094() As String
            Get
                Return ResourceManager.GetString("_#1094", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1095() As String
            Get
                Return ResourceManager.GetString("_#1095", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1096() As String
            Get
                Return ResourceManager.GetString("_#1096", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1097() As String
            Get
                Return ResourceManager.GetString("_#1097", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1098() As String
            Get
                Return ResourceManager.GetString("_#1098", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1099() As String
            Get
                Return ResourceManager.GetString("_#1099", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1100() As String
            Get
                Return ResourceManager.GetString("_#1100", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1101() As String
            Get
                Return ResourceManager.GetString("_#1101", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1102() As String
            Get
                Return ResourceManager.GetString("_#1102", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1103() As String
            Get
                Return ResourceManager.GetString("_#1103", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1104() As String
            Get
                Return ResourceManager.GetString("_#1104", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1105() As String
            Get
                Return ResourceManager.GetString("_#1105", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1106() As String
            Get
                Return ResourceManager.GetString("_#1106", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1107() As String
            Get
                Return ResourceManager.GetString("_#1107", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1108() As String
            Get
                Return ResourceManager.GetString("_#1108", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1109() As String
            Get
                Return ResourceManager.GetString("_#1109", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1110() As String
            Get
                Return ResourceManager.GetString("_#1110", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1111() As String
            Get
                Return ResourceManager.GetString("_#1111", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1112() As String
            Get
                Return ResourceManager.GetString("_#1112", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1113() As String
            Get
                Return ResourceManager.GetString("_#1113", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1114() As String
            Get
                Return ResourceManager.GetString("_#1114", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1115() As String
            Get
                Return ResourceManager.GetString("_#1115", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1116() As String
            Get
                Return ResourceManager.GetString("_#1116", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1117() As String
            Get
                Return ResourceManager.GetString("_#1117", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1118() As String
            Get
                Return ResourceManager.GetString("_#1118", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1119() As String
            Get
                Return ResourceManager.GetString("_#1119", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1120() As String
            Get
                Return ResourceManager.GetString("_#1120", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1121() As String
            Get
                Return ResourceManager.GetString("_#1121", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1122() As String
            Get
                Return ResourceManager.GetString("_#1122", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1123() As String
            Get
                Return ResourceManager.GetString("_#1123", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1124() As String
            Get
                Return ResourceManager.GetString("_#1124", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1125() As String
            Get
                Return ResourceManager.GetString("_#1125", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1126() As String
            Get
                Return ResourceManager.GetString("_#1126", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1127() As String
            Get
                Return ResourceManager.GetString("_#1127", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1128() As String
            Get
                Return ResourceManager.GetString("_#1128", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1129() As String
            Get
                Return ResourceManager.GetString("_#1129", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1130() As String
            Get
                Return ResourceManager.GetString("_#1130", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1131() As String
            Get
                Return ResourceManager.GetString("_#1131", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1132() As String
            Get
                Return ResourceManager.GetString("_#1132", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1133() As String
            Get
                Return ResourceManager.GetString("_#1133", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1134() As String
            Get
                Return ResourceManager.GetString("_#1134", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1135() As String
            Get
                Return ResourceManager.GetString("_#1135", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1136() As String
            Get
                Return ResourceManager.GetString("_#1136", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1137() As String
            Get
                Return ResourceManager.GetString("_#1137", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1138() As String
            Get
                Return ResourceManager.GetString("_#1138", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1139() As String
            Get
                Return ResourceManager.GetString("_#1139", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1140() As String
            Get
                Return ResourceManager.GetString("_#1140", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1141() As String
            Get
                Return ResourceManager.GetString("_#1141", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1142() As String
            Get
                Return ResourceManager.GetString("_#1142", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1143() As String
            Get
                Return ResourceManager.GetString("_#1143", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1144() As String
            Get
                Return ResourceManager.GetString("_#1144", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1145() As String
            Get
                Return ResourceManager.GetString("_#1145", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1146() As String
            Get
                Return ResourceManager.GetString("_#1146", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1147() As String
            Get
                Return ResourceManager.GetString("_#1147", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1148() As String
            Get
                Return ResourceManager.GetString("_#1148", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1149() As String
            Get
                Return ResourceManager.GetString("_#1149", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1150() As String
            Get
                Return ResourceManager.GetString("_#1150", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1151() As String
            Get
                Return ResourceManager.GetString("_#1151", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1152() As String
            Get
                Return ResourceManager.GetString("_#1152", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1153() As String
            Get
                Return ResourceManager.GetString("_#1153", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1154() As String
            Get
                Return ResourceManager.GetString("_#1154", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1155() As String
            Get
                Return ResourceManager.GetString("_#1155", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1156() As String
            Get
                Return ResourceManager.GetString("_#1156", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1157() As String
            Get
                Return ResourceManager.GetString("_#1157", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1158() As String
            Get
                Return ResourceManager.GetString("_#1158", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1159() As String
            Get
                Return ResourceManager.GetString("_#1159", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1160() As String
            Get
                Return ResourceManager.GetString("_#1160", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1161() As String
            Get
                Return ResourceManager.GetString("_#1161", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1162() As String
            Get
                Return ResourceManager.GetString("_#1162", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1163() As String
            Get
                Return ResourceManager.GetString("_#1163", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1164() As String
            Get
                Return ResourceManager.GetString("_#1164", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1165() As String
            Get
                Return ResourceManager.GetString("_#1165", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1166() As String
            Get
                Return ResourceManager.GetString("_#1166", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1167() As String
            Get
                Return ResourceManager.GetString("_#1167", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1168() As String
            Get
                Return ResourceManager.GetString("_#1168", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1169() As String
            Get
                Return ResourceManager.GetString("_#1169", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1170() As String
            Get
                Return ResourceManager.GetString("_#1170", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1171() As String
            Get
                Return ResourceManager.GetString("_#1171", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1172() As String
            Get
                Return ResourceManager.GetString("_#1172", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1173() As String
            Get
                Return ResourceManager.GetString("_#1173", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1174() As String
            Get
                Return ResourceManager.GetString("_#1174", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1175() As String
            Get
                Return ResourceManager.GetString("_#1175", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1176() As String
            Get
                Return ResourceManager.GetString("_#1176", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1177() As String
            Get
                Return ResourceManager.GetString("_#1177", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1178() As String
            Get
                Return ResourceManager.GetString("_#1178", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1179() As String
            Get
                Return ResourceManager.GetString("_#1179", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1180() As String
            Get
                Return ResourceManager.GetString("_#1180", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1181() As String
            Get
                Return ResourceManager.GetString("_#1181", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1182() As String
            Get
                Return ResourceManager.GetString("_#1182", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1183() As String
            Get
                Return ResourceManager.GetString("_#1183", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1184() As String
            Get
                Return ResourceManager.GetString("_#1184", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1185() As String
            Get
                Return ResourceManager.GetString("_#1185", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1186() As String
            Get
                Return ResourceManager.GetString("_#1186", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1187() As String
            Get
                Return ResourceManager.GetString("_#1187", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1188() As String
            Get
                Return ResourceManager.GetString("_#1188", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1189() As String
            Get
                Return ResourceManager.GetString("_#1189", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1190() As String
            Get
                Return ResourceManager.GetString("_#1190", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1191() As String
            Get
                Return ResourceManager.GetString("_#1191", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1192() As String
            Get
                Return ResourceManager.GetString("_#1192", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1193() As String
            Get
                Return ResourceManager.GetString("_#1193", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1194() As String
            Get
                Return ResourceManager.GetString("_#1194", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1195() As String
            Get
                Return ResourceManager.GetString("_#1195", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1196() As String
            Get
                Return ResourceManager.GetString("_#1196", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1197() As String
            Get
                Return ResourceManager.GetString("_#1197", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1198() As String
            Get
                Return ResourceManager.GetString("_#1198", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1199() As String
            Get
                Return ResourceManager.GetString("_#1199", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1200() As String
            Get
                Return ResourceManager.GetString("_#1200", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1201() As String
            Get
                Return ResourceManager.GetString("_#1201", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1202() As String
            Get
                Return ResourceManager.GetString("_#1202", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1203() As String
            Get
                Return ResourceManager.GetString("_#1203", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1204() As String
            Get
                Return ResourceManager.GetString("_#1204", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1205() As String
            Get
                Return ResourceManager.GetString("_#1205", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1206() As String
            Get
                Return ResourceManager.GetString("_#1206", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1207() As String
            Get
                Return ResourceManager.GetString("_#1207", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1208() As String
            Get
                Return ResourceManager.GetString("_#1208", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1209() As String
            Get
                Return ResourceManager.GetString("_#1209", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1210() As String
            Get
                Return ResourceManager.GetString("_#1210", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1211() As String
            Get
                Return ResourceManager.GetString("_#1211", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1212() As String
            Get
                Return ResourceManager.GetString("_#1212", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1213() As String
            Get
                Return ResourceManager.GetString("_#1213", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1214() As String
            Get
                Return ResourceManager.GetString("_#1214", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1215() As String
            Get
                Return ResourceManager.GetString("_#1215", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1216() As String
            Get
                Return ResourceManager.GetString("_#1216", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1217() As String
            Get
                Return ResourceManager.GetString("_#1217", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1218() As String
            Get
                Return ResourceManager.GetString("_#1218", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1219() As String
            Get
                Return ResourceManager.GetString("_#1219", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1220() As String
            Get
                Return ResourceManager.GetString("_#1220", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1221() As String
            Get
                Return ResourceManager.GetString("_#1221", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1222() As String
            Get
                Return ResourceManager.GetString("_#1222", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1223() As String
            Get
                Return ResourceManager.GetString("_#1223", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1224() As String
            Get
                Return ResourceManager.GetString("_#1224", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1225() As String
            Get
                Return ResourceManager.GetString("_#1225", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1226() As String
            Get
                Return ResourceManager.GetString("_#1226", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1227() As String
            Get
                Return ResourceManager.GetString("_#1227", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1228() As String
            Get
                Return ResourceManager.GetString("_#1228", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1229() As String
            Get
                Return ResourceManager.GetString("_#1229", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1230() As String
            Get
                Return ResourceManager.GetString("_#1230", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1231() As String
            Get
                Return ResourceManager.GetString("_#1231", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1232() As String
            Get
                Return ResourceManager.GetString("_#1232", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1233() As String
            Get
                Return ResourceManager.GetString("_#1233", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1234() As String
            Get
                Return ResourceManager.GetString("_#1234", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1235() As String
            Get
                Return ResourceManager.GetString("_#1235", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1236() As String
            Get
                Return ResourceManager.GetString("_#1236", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1237() As String
            Get
                Return ResourceManager.GetString("_#1237", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1238() As String
            Get
                Return ResourceManager.GetString("_#1238", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1239() As String
            Get
                Return ResourceManager.GetString("_#1239", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1240() As String
            Get
                Return ResourceManager.GetString("_#1240", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1241() As String
            Get
                Return ResourceManager.GetString("_#1241", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1242() As String
            Get
                Return ResourceManager.GetString("_#1242", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1243() As String
            Get
                Return ResourceManager.GetString("_#1243", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1244() As String
            Get
                Return ResourceManager.GetString("_#1244", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1245() As String
            Get
                Return ResourceManager.GetString("_#1245", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1246() As String
            Get
                Return ResourceManager.GetString("_#1246", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1247() As String
            Get
                Return ResourceManager.GetString("_#1247", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1248() As String
            Get
                Return ResourceManager.GetString("_#1248", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1249() As String
            Get
                Return ResourceManager.GetString("_#1249", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1250() As String
            Get
                Return ResourceManager.GetString("_#1250", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1251() As String
            Get
                Return ResourceManager.GetString("_#1251", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1252() As String
            Get
                Return ResourceManager.GetString("_#1252", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1253() As String
            Get
                Return ResourceManager.GetString("_#1253", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1254() As String
            Get
                Return ResourceManager.GetString("_#1254", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1255() As String
            Get
                Return ResourceManager.GetString("_#1255", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1256() As String
            Get
                Return ResourceManager.GetString("_#1256", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1257() As String
            Get
                Return ResourceManager.GetString("_#1257", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1258() As String
            Get
                Return ResourceManager.GetString("_#1258", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1259() As String
            Get
                Return ResourceManager.GetString("_#1259", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1260() As String
            Get
                Return ResourceManager.GetString("_#1260", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1261() As String
            Get
                Return ResourceManager.GetString("_#1261", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1262() As String
            Get
                Return ResourceManager.GetString("_#1262", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1263() As String
            Get
                Return ResourceManager.GetString("_#1263", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1264() As String
            Get
                Return ResourceManager.GetString("_#1264", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1265() As String
            Get
                Return ResourceManager.GetString("_#1265", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1266() As String
            Get
                Return ResourceManager.GetString("_#1266", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1267() As String
            Get
                Return ResourceManager.GetString("_#1267", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1268() As String
            Get
                Return ResourceManager.GetString("_#1268", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1269() As String
            Get
                Return ResourceManager.GetString("_#1269", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1270() As String
            Get
                Return ResourceManager.GetString("_#1270", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __1271() As String
            Get
                Return ResourceManager.GetString("_#1271", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
