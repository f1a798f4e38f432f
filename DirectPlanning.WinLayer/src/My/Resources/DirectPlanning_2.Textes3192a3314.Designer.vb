Option Strict On
Option Explicit On


Namespace My.Resources

    Partial Friend Class DirectPlanning_2

        Friend Shared ReadOnly Property __3192() As String
            Get
                Return ResourceManager.GetString("_#3192", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3193() As String
            Get
                Return ResourceManager.GetString("_#3193", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3194() As String
            Get
                Return ResourceManager.GetString("_#3194", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3195() As String
            Get
                Return ResourceManager.GetString("_#3195", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3196() As String
            Get
                Return ResourceManager.GetString("_#3196", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3197() As String
            Get
                Return ResourceManager.GetString("_#3197", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3198() As String
            Get
                Return ResourceManager.GetString("_#3198", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3199() As String
            Get
                Return ResourceManager.GetString("_#3199", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3200() As String
            Get
                Return ResourceManager.GetString("_#3200", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3201() As String
            Get
                Return ResourceManager.GetString("_#3201", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3202() As String
            Get
                Return ResourceManager.GetString("_#3202", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3203() As String
            Get
                Return ResourceManager.GetString("_#3203", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3204() As String
            Get
                Return ResourceManager.GetString("_#3204", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3205() As String
            Get
                Return ResourceManager.GetString("_#3205", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3206() As String
            Get
                Return ResourceManager.GetString("_#3206", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3207() As String
            Get
                Return ResourceManager.GetString("_#3207", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3208() As String
            Get
                Return ResourceManager.GetString("_#3208", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3209() As String
            Get
                Return ResourceManager.GetString("_#3209", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3210() As String
            Get
                Return ResourceManager.GetString("_#3210", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3211() As String
            Get
                Return ResourceManager.GetString("_#3211", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3212() As String
            Get
                Return ResourceManager.GetString("_#3212", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3213() As String
            Get
                Return ResourceManager.GetString("_#3213", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3214() As String
            Get
                Return ResourceManager.GetString("_#3214", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3215() As String
            Get
                Return ResourceManager.GetString("_#3215", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3216() As String
            Get
                Return ResourceManager.GetString("_#3216", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3217() As String
            Get
                Return ResourceManager.GetString("_#3217", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3218() As String
            Get
                Return ResourceManager.GetString("_#3218", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3219() As String
            Get
                Return ResourceManager.GetString("_#3219", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3220() As String
            Get
                Return ResourceManager.GetString("_#3220", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3221() As String
            Get
                Return ResourceManager.GetString("_#3221", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3222() As String
            Get
                Return ResourceManager.GetString("_#3222", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3223() As String
            Get
                Return ResourceManager.GetString("_#3223", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3224() As String
            Get
                Return ResourceManager.GetString("_#3224", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3225() As String
            Get
                Return ResourceManager.GetString("_#3225", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3226() As String
            Get
                Return ResourceManager.GetString("_#3226", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3227() As String
            Get
                Return ResourceManager.GetString("_#3227", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3228() As String
            Get
                Return ResourceManager.GetString("_#3228", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3229() As String
            Get
                Return ResourceManager.GetString("_#3229", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3230() As String
            Get
                Return ResourceManager.GetString("_#3230", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3231() As String
            Get
                Return ResourceManager.GetString("_#3231", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3232() As String
            Get
                Return ResourceManager.GetString("_#3232", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3233() As String
            Get
                Return ResourceManager.GetString("_#3233", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3234() As String
            Get
                Return ResourceManager.GetString("_#3234", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3235() As String
            Get
                Return ResourceManager.GetString("_#3235", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3236() As String
            Get
                Return ResourceManager.GetString("_#3236", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3237() As String
            Get
                Return ResourceManager.GetString("_#3237", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3238() As String
            Get
                Return ResourceManager.GetString("_#3238", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3239() As String
            Get
                Return ResourceManager.GetString("_#3239", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3240() As String
            Get
                Return ResourceManager.GetString("_#3240", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3241() As String
            Get
                Return ResourceManager.GetString("_#3241", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3242() As String
            Get
                Return ResourceManager.GetString("_#3242", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3243() As String
            Get
                Return ResourceManager.GetString("_#3243", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3244() As String
            Get
                Return ResourceManager.GetString("_#3244", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3245() As String
            Get
                Return ResourceManager.GetString("_#3245", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3246() As String
            Get
                Return ResourceManager.GetString("_#3246", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3247() As String
            Get
                Return ResourceManager.GetString("_#3247", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3248() As String
            Get
                Return ResourceManager.GetString("_#3248", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3249() As String
            Get
                Return ResourceManager.GetString("_#3249", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3250() As String
            Get
                Return ResourceManager.GetString("_#3250", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3251() As String
            Get
                Return ResourceManager.GetString("_#3251", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3252() As String
            Get
                Return ResourceManager.GetString("_#3252", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3253() As String
            Get
                Return ResourceManager.GetString("_#3253", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3254() As String
            Get
                Return ResourceManager.GetString("_#3254", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3255() As String
            Get
                Return ResourceManager.GetString("_#3255", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3256() As String
            Get
                Return ResourceManager.GetString("_#3256", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3257() As String
            Get
                Return ResourceManager.GetString("_#3257", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3258() As String
            Get
                Return ResourceManager.GetString("_#3258", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3259() As String
            Get
                Return ResourceManager.GetString("_#3259", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3260() As String
            Get
                Return ResourceManager.GetString("_#3260", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3261() As String
            Get
                Return ResourceManager.GetString("_#3261", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3262() As String
            Get
                Return ResourceManager.GetString("_#3262", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3263() As String
            Get
                Return ResourceManager.GetString("_#3263", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3264() As String
            Get
                Return ResourceManager.GetString("_#3264", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3265() As String
            Get
                Return ResourceManager.GetString("_#3265", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3266() As String
            Get
                Return ResourceManager.GetString("_#3266", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3267() As String
            Get
                Return ResourceManager.GetString("_#3267", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3268() As String
            Get
                Return ResourceManager.GetString("_#3268", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3269() As String
            Get
                Return ResourceManager.GetString("_#3269", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3270() As String
            Get
                Return ResourceManager.GetString("_#3270", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3271() As String
            Get
                Return ResourceManager.GetString("_#3271", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3272() As String
            Get
                Return ResourceManager.GetString("_#3272", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3273() As String
            Get
                Return ResourceManager.GetString("_#3273", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3274() As String
            Get
                Return ResourceManager.GetString("_#3274", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3275() As String
            Get
                Return ResourceManager.GetString("_#3275", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3276() As String
            Get
                Return ResourceManager.GetString("_#3276", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3277() As String
            Get
                Return ResourceManager.GetString("_#3277", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3278() As String
            Get
                Return ResourceManager.GetString("_#3278", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3279() As String
            Get
                Return ResourceManager.GetString("_#3279", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3280() As String
            Get
                Return ResourceManager.GetString("_#3280", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3281() As String
            Get
                Return ResourceManager.GetString("_#3281", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3282() As String
            Get
                Return ResourceManager.GetString("_#3282", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3283() As String
            Get
                Return ResourceManager.GetString("_#3283", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3284() As String
            Get
                Return ResourceManager.GetString("_#3284", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3285() As String
            Get
                Return ResourceManager.GetString("_#3285", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3286() As String
            Get
                Return ResourceManager.GetString("_#3286", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3287() As String
            Get
                Return ResourceManager.GetString("_#3287", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3288() As String
            Get
                Return ResourceManager.GetString("_#3288", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3289() As String
            Get
                Return ResourceManager.GetString("_#3289", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3290() As String
            Get
                Return ResourceManager.GetString("_#3290", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3291() As String
            Get
                Return ResourceManager.GetString("_#3291", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3292() As String
            Get
                Return ResourceManager.GetString("_#3292", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3293() As String
            Get
                Return ResourceManager.GetString("_#3293", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3294() As String
            Get
                Return ResourceManager.GetString("_#3294", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3295() As String
            Get
                Return ResourceManager.GetString("_#3295", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3296() As String
            Get
                Return ResourceManager.GetString("_#3296", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3297() As String
            Get
                Return ResourceManager.GetString("_#3297", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3298() As String
            Get
                Return ResourceManager.GetString("_#3298", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3299() As String
            Get
                Return ResourceManager.GetString("_#3299", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3300() As String
            Get
                Return ResourceManager.GetString("_#3300", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3301() As String
            Get
                Return ResourceManager.GetString("_#3301", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3302() As String
            Get
                Return ResourceManager.GetString("_#3302", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3303() As String
            Get
                Return ResourceManager.GetString("_#3303", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3304() As String
            Get
                Return ResourceManager.GetString("_#3304", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3305() As String
            Get
                Return ResourceManager.GetString("_#3305", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3306() As String
            Get
                Return ResourceManager.GetString("_#3306", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3307() As String
            Get
                Return ResourceManager.GetString("_#3307", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3308() As String
            Get
                Return ResourceManager.GetString("_#3308", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3309() As String
            Get
                Return ResourceManager.GetString("_#3309", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3310() As String
            Get
                Return ResourceManager.GetString("_#3310", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3311() As String
            Get
                Return ResourceManager.GetString("_#3311", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3312() As String
            Get
                Return ResourceManager.GetString("_#3312", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3313() As String
            Get
                Return ResourceManager.GetString("_#3313", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3314() As String
            Get
                Return ResourceManager.GetString("_#3314", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
