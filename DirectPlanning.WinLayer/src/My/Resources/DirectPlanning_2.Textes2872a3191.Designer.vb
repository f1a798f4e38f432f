Namespace My.Resources

    Partial Friend Class DirectPlanning_2

        Friend Shared ReadOnly Property __2872() As String
            Get
                Return ResourceManager.GetString("_#2872", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2873() As String
            Get
                Return ResourceManager.GetString("_#2873", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2874() As String
            Get
                Return ResourceManager.GetString("_#2874", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2875() As String
            Get
                Return ResourceManager.GetString("_#2875", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2876() As String
            Get
                Return ResourceManager.GetString("_#2876", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2877() As String
            Get
                Return ResourceManager.GetString("_#2877", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2878() As String
            Get
                Return ResourceManager.GetString("_#2878", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2879() As String
            Get
                Return ResourceManager.GetString("_#2879", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2880() As String
            Get
                Return ResourceManager.GetString("_#2880", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2881() As String
            Get
                Return ResourceManager.GetString("_#2881", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2882() As String
            Get
                Return ResourceManager.GetString("_#2882", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2883() As String
            Get
                Return ResourceManager.GetString("_#2883", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2884() As String
            Get
                Return ResourceManager.GetString("_#2884", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2885() As String
            Get
                Return ResourceManager.GetString("_#2885", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2886() As String
            Get
                Return ResourceManager.GetString("_#2886", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2887() As String
            Get
                Return ResourceManager.GetString("_#2887", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2888() As String
            Get
                Return ResourceManager.GetString("_#2888", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2889() As String
            Get
                Return ResourceManager.GetString("_#2889", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2890() As String
            Get
                Return ResourceManager.GetString("_#2890", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2891() As String
            Get
                Return ResourceManager.GetString("_#2891", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2892() As String
            Get
                Return ResourceManager.GetString("_#2892", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2893() As String
            Get
                Return ResourceManager.GetString("_#2893", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2894() As String
            Get
                Return ResourceManager.GetString("_#2894", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2895() As String
            Get
                Return ResourceManager.GetString("_#2895", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2896() As String
            Get
                Return ResourceManager.GetString("_#2896", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2897() As String
            Get
                Return ResourceManager.GetString("_#2897", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2898() As String
            Get
                Return ResourceManager.GetString("_#2898", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2899() As String
            Get
                Return ResourceManager.GetString("_#2899", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2900() As String
            Get
                Return ResourceManager.GetString("_#2900", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2901() As String
            Get
                Return ResourceManager.GetString("_#2901", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2902() As String
            Get
                Return ResourceManager.GetString("_#2902", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2903() As String
            Get
                Return ResourceManager.GetString("_#2903", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2904() As String
            Get
                Return ResourceManager.GetString("_#2904", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2905() As String
            Get
                Return ResourceManager.GetString("_#2905", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2906() As String
            Get
                Return ResourceManager.GetString("_#2906", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2907() As String
            Get
                Return ResourceManager.GetString("_#2907", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2908() As String
            Get
                Return ResourceManager.GetString("_#2908", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2909() As String
            Get
                Return ResourceManager.GetString("_#2909", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2910() As String
            Get
                Return ResourceManager.GetString("_#2910", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2911() As String
            Get
                Return ResourceManager.GetString("_#2911", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2912() As String
            Get
                Return ResourceManager.GetString("_#2912", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2913() As String
            Get
                Return ResourceManager.GetString("_#2913", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2914() As String
            Get
                Return ResourceManager.GetString("_#2914", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2915() As String
            Get
                Return ResourceManager.GetString("_#2915", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2916() As String
            Get
                Return ResourceManager.GetString("_#2916", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2917() As String
            Get
                Return ResourceManager.GetString("_#2917", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2918() As String
            Get
                Return ResourceManager.GetString("_#2918", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2919() As String
            Get
                Return ResourceManager.GetString("_#2919", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2920() As String
            Get
                Return ResourceManager.GetString("_#2920", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2921() As String
            Get
                Return ResourceManager.GetString("_#2921", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2922() As String
            Get
                Return ResourceManager.GetString("_#2922", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2923() As String
            Get
                Return ResourceManager.GetString("_#2923", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2924() As String
            Get
                Return ResourceManager.GetString("_#2924", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2925() As String
            Get
                Return ResourceManager.GetString("_#2925", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2926() As String
            Get
                Return ResourceManager.GetString("_#2926", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2927() As String
            Get
                Return ResourceManager.GetString("_#2927", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2928() As String
            Get
                Return ResourceManager.GetString("_#2928", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2929() As String
            Get
                Return ResourceManager.GetString("_#2929", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2930() As String
            Get
                Return ResourceManager.GetString("_#2930", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2931() As String
            Get
                Return ResourceManager.GetString("_#2931", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2932() As String
            Get
                Return ResourceManager.GetString("_#2932", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2933() As String
            Get
                Return ResourceManager.GetString("_#2933", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2934() As String
            Get
                Return ResourceManager.GetString("_#2934", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2935() As String
            Get
                Return ResourceManager.GetString("_#2935", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2936() As String
            Get
                Return ResourceManager.GetString("_#2936", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2937() As String
            Get
                Return ResourceManager.GetString("_#2937", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2938() As String
            Get
                Return ResourceManager.GetString("_#2938", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2939() As String
            Get
                Return ResourceManager.GetString("_#2939", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2940() As String
            Get
                Return ResourceManager.GetString("_#2940", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2941() As String
            Get
                Return ResourceManager.GetString("_#2941", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2942() As String
            Get
                Return ResourceManager.GetString("_#2942", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2943() As String
            Get
                Return ResourceManager.GetString("_#2943", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2944() As String
            Get
                Return ResourceManager.GetString("_#2944", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2945() As String
            Get
                Return ResourceManager.GetString("_#2945", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2946() As String
            Get
                Return ResourceManager.GetString("_#2946", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2947() As String
            Get
                Return ResourceManager.GetString("_#2947", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2948() As String
            Get
                Return ResourceManager.GetString("_#2948", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2949() As String
            Get
                Return ResourceManager.GetString("_#2949", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2950() As String
            Get
                Return ResourceManager.GetString("_#2950", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2951() As String
            Get
                Return ResourceManager.GetString("_#2951", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2952() As String
            Get
                Return ResourceManager.GetString("_#2952", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2953() As String
            Get
                Return ResourceManager.GetString("_#2953", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2954() As String
            Get
                Return ResourceManager.GetString("_#2954", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2955() As String
            Get
                Return ResourceManager.GetString("_#2955", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2956() As String
            Get
                Return ResourceManager.GetString("_#2956", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2957() As String
            Get
                Return ResourceManager.GetString("_#2957", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2958() As String
            Get
                Return ResourceManager.GetString("_#2958", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2959() As String
            Get
                Return ResourceManager.GetString("_#2959", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2960() As String
            Get
                Return ResourceManager.GetString("_#2960", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2961() As String
            Get
                Return ResourceManager.GetString("_#2961", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2962() As String
            Get
                Return ResourceManager.GetString("_#2962", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2963() As String
            Get
                Return ResourceManager.GetString("_#2963", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2964() As String
            Get
                Return ResourceManager.GetString("_#2964", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2965() As String
            Get
                Return ResourceManager.GetString("_#2965", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2966() As String
            Get
                Return ResourceManager.GetString("_#2966", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2967() As String
            Get
                Return ResourceManager.GetString("_#2967", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2968() As String
            Get
                Return ResourceManager.GetString("_#2968", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2969() As String
            Get
                Return ResourceManager.GetString("_#2969", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2970() As String
            Get
                Return ResourceManager.GetString("_#2970", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2971() As String
            Get
                Return ResourceManager.GetString("_#2971", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2972() As String
            Get
                Return ResourceManager.GetString("_#2972", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2973() As String
            Get
                Return ResourceManager.GetString("_#2973", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2974() As String
            Get
                Return ResourceManager.GetString("_#2974", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2975() As String
            Get
                Return ResourceManager.GetString("_#2975", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2976() As String
            Get
                Return ResourceManager.GetString("_#2976", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2977() As String
            Get
                Return ResourceManager.GetString("_#2977", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2978() As String
            Get
                Return ResourceManager.GetString("_#2978", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2979() As String
            Get
                Return ResourceManager.GetString("_#2979", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2980() As String
            Get
                Return ResourceManager.GetString("_#2980", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2981() As String
            Get
                Return ResourceManager.GetString("_#2981", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2982() As String
            Get
                Return ResourceManager.GetString("_#2982", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2983() As String
            Get
                Return ResourceManager.GetString("_#2983", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2984() As String
            Get
                Return ResourceManager.GetString("_#2984", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2985() As String
            Get
                Return ResourceManager.GetString("_#2985", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2986() As String
            Get
                Return ResourceManager.GetString("_#2986", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2987() As String
            Get
                Return ResourceManager.GetString("_#2987", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2988() As String
            Get
                Return ResourceManager.GetString("_#2988", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2989() As String
            Get
                Return ResourceManager.GetString("_#2989", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2990() As String
            Get
                Return ResourceManager.GetString("_#2990", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2991() As String
            Get
                Return ResourceManager.GetString("_#2991", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2992() As String
            Get
                Return ResourceManager.GetString("_#2992", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2993() As String
            Get
                Return ResourceManager.GetString("_#2993", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2994() As String
            Get
                Return ResourceManager.GetString("_#2994", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2995() As String
            Get
                Return ResourceManager.GetString("_#2995", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2996() As String
            Get
                Return ResourceManager.GetString("_#2996", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2997() As String
            Get
                Return ResourceManager.GetString("_#2997", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2998() As String
            Get
                Return ResourceManager.GetString("_#2998", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __2999() As String
            Get
                Return ResourceManager.GetString("_#2999", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3000() As String
            Get
                Return ResourceManager.GetString("_#3000", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3001() As String
            Get
                Return ResourceManager.GetString("_#3001", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3002() As String
            Get
                Return ResourceManager.GetString("_#3002", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3003() As String
            Get
                Return ResourceManager.GetString("_#3003", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3004() As String
            Get
                Return ResourceManager.GetString("_#3004", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3005() As String
            Get
                Return ResourceManager.GetString("_#3005", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3006() As String
            Get
                Return ResourceManager.GetString("_#3006", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3007() As String
            Get
                Return ResourceManager.GetString("_#3007", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3008() As String
            Get
                Return ResourceManager.GetString("_#3008", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3009() As String
            Get
                Return ResourceManager.GetString("_#3009", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3010() As String
            Get
                Return ResourceManager.GetString("_#3010", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3011() As String
            Get
                Return ResourceManager.GetString("_#3011", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3012() As String
            Get
                Return ResourceManager.GetString("_#3012", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3013() As String
            Get
                Return ResourceManager.GetString("_#3013", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3014() As String
            Get
                Return ResourceManager.GetString("_#3014", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3015() As String
            Get
                Return ResourceManager.GetString("_#3015", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3016() As String
            Get
                Return ResourceManager.GetString("_#3016", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3017() As String
            Get
                Return ResourceManager.GetString("_#3017", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3018() As String
            Get
                Return ResourceManager.GetString("_#3018", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3019() As String
            Get
                Return ResourceManager.GetString("_#3019", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3020() As String
            Get
                Return ResourceManager.GetString("_#3020", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3021() As String
            Get
                Return ResourceManager.GetString("_#3021", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3022() As String
            Get
                Return ResourceManager.GetString("_#3022", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3023() As String
            Get
                Return ResourceManager.GetString("_#3023", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3024() As String
            Get
                Return ResourceManager.GetString("_#3024", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3025() As String
            Get
                Return ResourceManager.GetString("_#3025", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3026() As String
            Get
                Return ResourceManager.GetString("_#3026", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3027() As String
            Get
                Return ResourceManager.GetString("_#3027", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3028() As String
            Get
                Return ResourceManager.GetString("_#3028", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3029() As String
            Get
                Return ResourceManager.GetString("_#3029", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3030() As String
            Get
                Return ResourceManager.GetString("_#3030", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3031() As String
            Get
                Return ResourceManager.GetString("_#3031", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3032() As String
            Get
                Return ResourceManager.GetString("_#3032", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3033() As String
            Get
                Return ResourceManager.GetString("_#3033", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3034() As String
            Get
                Return ResourceManager.GetString("_#3034", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3035() As String
            Get
                Return ResourceManager.GetString("_#3035", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3036() As String
            Get
                Return ResourceManager.GetString("_#3036", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3037() As String
            Get
                Return ResourceManager.GetString("_#3037", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3038() As String
            Get
                Return ResourceManager.GetString("_#3038", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3039() As String
            Get
                Return ResourceManager.GetString("_#3039", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3040() As String
            Get
                Return ResourceManager.GetString("_#3040", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3041() As String
            Get
                Return ResourceManager.GetString("_#3041", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3042() As String
            Get
                Return ResourceManager.GetString("_#3042", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3043() As String
            Get
                Return ResourceManager.GetString("_#3043", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3044() As String
            Get
                Return ResourceManager.GetString("_#3044", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3045() As String
            Get
                Return ResourceManager.GetString("_#3045", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3046() As String
            Get
                Return ResourceManager.GetString("_#3046", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3047() As String
            Get
                Return ResourceManager.GetString("_#3047", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3048() As String
            Get
                Return ResourceManager.GetString("_#3048", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3049() As String
            Get
                Return ResourceManager.GetString("_#3049", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3050() As String
            Get
                Return ResourceManager.GetString("_#3050", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3051() As String
            Get
                Return ResourceManager.GetString("_#3051", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3052() As String
            Get
                Return ResourceManager.GetString("_#3052", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3053() As String
            Get
                Return ResourceManager.GetString("_#3053", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3054() As String
            Get
                Return ResourceManager.GetString("_#3054", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3055() As String
            Get
                Return ResourceManager.GetString("_#3055", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3056() As String
            Get
                Return ResourceManager.GetString("_#3056", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3057() As String
            Get
                Return ResourceManager.GetString("_#3057", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3058() As String
            Get
                Return ResourceManager.GetString("_#3058", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3059() As String
            Get
                Return ResourceManager.GetString("_#3059", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3060() As String
            Get
                Return ResourceManager.GetString("_#3060", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3061() As String
            Get
                Return ResourceManager.GetString("_#3061", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3062() As String
            Get
                Return ResourceManager.GetString("_#3062", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3063() As String
            Get
                Return ResourceManager.GetString("_#3063", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3064() As String
            Get
                Return ResourceManager.GetString("_#3064", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3065() As String
            Get
                Return ResourceManager.GetString("_#3065", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3066() As String
            Get
                Return ResourceManager.GetString("_#3066", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3067() As String
            Get
                Return ResourceManager.GetString("_#3067", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3068() As String
            Get
                Return ResourceManager.GetString("_#3068", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3069() As String
            Get
                Return ResourceManager.GetString("_#3069", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3070() As String
            Get
                Return ResourceManager.GetString("_#3070", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3071() As String
            Get
                Return ResourceManager.GetString("_#3071", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3072() As String
            Get
                Return ResourceManager.GetString("_#3072", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3073() As String
            Get
                Return ResourceManager.GetString("_#3073", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3074() As String
            Get
                Return ResourceManager.GetString("_#3074", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3075() As String
            Get
                Return ResourceManager.GetString("_#3075", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3076() As String
            Get
                Return ResourceManager.GetString("_#3076", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3077() As String
            Get
                Return ResourceManager.GetString("_#3077", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3078() As String
            Get
                Return ResourceManager.GetString("_#3078", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3079() As String
            Get
                Return ResourceManager.GetString("_#3079", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3080() As String
            Get
                Return ResourceManager.GetString("_#3080", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3081() As String
            Get
                Return ResourceManager.GetString("_#3081", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3082() As String
            Get
                Return ResourceManager.GetString("_#3082", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3083() As String
            Get
                Return ResourceManager.GetString("_#3083", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3084() As String
            Get
                Return ResourceManager.GetString("_#3084", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3085() As String
            Get
                Return ResourceManager.GetString("_#3085", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3086() As String
            Get
                Return ResourceManager.GetString("_#3086", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3087() As String
            Get
                Return ResourceManager.GetString("_#3087", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3088() As String
            Get
                Return ResourceManager.GetString("_#3088", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3089() As String
            Get
                Return ResourceManager.GetString("_#3089", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3090() As String
            Get
                Return ResourceManager.GetString("_#3090", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3091() As String
            Get
                Return ResourceManager.GetString("_#3091", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3092() As String
            Get
                Return ResourceManager.GetString("_#3092", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3093() As String
            Get
                Return ResourceManager.GetString("_#3093", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3094() As String
            Get
                Return ResourceManager.GetString("_#3094", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3095() As String
            Get
                Return ResourceManager.GetString("_#3095", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3096() As String
            Get
                Return ResourceManager.GetString("_#3096", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3097() As String
            Get
                Return ResourceManager.GetString("_#3097", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3098() As String
            Get
                Return ResourceManager.GetString("_#3098", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3099() As String
            Get
                Return ResourceManager.GetString("_#3099", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3100() As String
            Get
                Return ResourceManager.GetString("_#3100", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3101() As String
            Get
                Return ResourceManager.GetString("_#3101", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3102() As String
            Get
                Return ResourceManager.GetString("_#3102", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3103() As String
            Get
                Return ResourceManager.GetString("_#3103", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3104() As String
            Get
                Return ResourceManager.GetString("_#3104", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3105() As String
            Get
                Return ResourceManager.GetString("_#3105", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3106() As String
            Get
                Return ResourceManager.GetString("_#3106", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3107() As String
            Get
                Return ResourceManager.GetString("_#3107", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3108() As String
            Get
                Return ResourceManager.GetString("_#3108", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3109() As String
            Get
                Return ResourceManager.GetString("_#3109", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3110() As String
            Get
                Return ResourceManager.GetString("_#3110", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3111() As String
            Get
                Return ResourceManager.GetString("_#3111", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3112() As String
            Get
                Return ResourceManager.GetString("_#3112", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3113() As String
            Get
                Return ResourceManager.GetString("_#3113", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3114() As String
            Get
                Return ResourceManager.GetString("_#3114", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3115() As String
            Get
                Return ResourceManager.GetString("_#3115", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3116() As String
            Get
                Return ResourceManager.GetString("_#3116", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3117() As String
            Get
                Return ResourceManager.GetString("_#3117", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3118() As String
            Get
                Return ResourceManager.GetString("_#3118", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3119() As String
            Get
                Return ResourceManager.GetString("_#3119", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3120() As String
            Get
                Return ResourceManager.GetString("_#3120", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3121() As String
            Get
                Return ResourceManager.GetString("_#3121", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3122() As String
            Get
                Return ResourceManager.GetString("_#3122", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3123() As String
            Get
                Return ResourceManager.GetString("_#3123", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3124() As String
            Get
                Return ResourceManager.GetString("_#3124", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3125() As String
            Get
                Return ResourceManager.GetString("_#3125", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3126() As String
            Get
                Return ResourceManager.GetString("_#3126", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3127() As String
            Get
                Return ResourceManager.GetString("_#3127", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3128() As String
            Get
                Return ResourceManager.GetString("_#3128", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3129() As String
            Get
                Return ResourceManager.GetString("_#3129", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3130() As String
            Get
                Return ResourceManager.GetString("_#3130", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3131() As String
            Get
                Return ResourceManager.GetString("_#3131", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3132() As String
            Get
                Return ResourceManager.GetString("_#3132", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3133() As String
            Get
                Return ResourceManager.GetString("_#3133", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3134() As String
            Get
                Return ResourceManager.GetString("_#3134", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3135() As String
            Get
                Return ResourceManager.GetString("_#3135", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3136() As String
            Get
                Return ResourceManager.GetString("_#3136", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3137() As String
            Get
                Return ResourceManager.GetString("_#3137", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3138() As String
            Get
                Return ResourceManager.GetString("_#3138", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3139() As String
            Get
                Return ResourceManager.GetString("_#3139", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3140() As String
            Get
                Return ResourceManager.GetString("_#3140", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3141() As String
            Get
                Return ResourceManager.GetString("_#3141", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3142() As String
            Get
                Return ResourceManager.GetString("_#3142", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3143() As String
            Get
                Return ResourceManager.GetString("_#3143", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3144() As String
            Get
                Return ResourceManager.GetString("_#3144", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3145() As String
            Get
                Return ResourceManager.GetString("_#3145", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3146() As String
            Get
                Return ResourceManager.GetString("_#3146", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3147() As String
            Get
                Return ResourceManager.GetString("_#3147", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3148() As String
            Get
                Return ResourceManager.GetString("_#3148", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3149() As String
            Get
                Return ResourceManager.GetString("_#3149", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3150() As String
            Get
                Return ResourceManager.GetString("_#3150", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3151() As String
            Get
                Return ResourceManager.GetString("_#3151", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3152() As String
            Get
                Return ResourceManager.GetString("_#3152", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3153() As String
            Get
                Return ResourceManager.GetString("_#3153", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3154() As String
            Get
                Return ResourceManager.GetString("_#3154", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3155() As String
            Get
                Return ResourceManager.GetString("_#3155", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3156() As String
            Get
                Return ResourceManager.GetString("_#3156", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3157() As String
            Get
                Return ResourceManager.GetString("_#3157", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3158() As String
            Get
                Return ResourceManager.GetString("_#3158", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3159() As String
            Get
                Return ResourceManager.GetString("_#3159", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3160() As String
            Get
                Return ResourceManager.GetString("_#3160", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3161() As String
            Get
                Return ResourceManager.GetString("_#3161", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3162() As String
            Get
                Return ResourceManager.GetString("_#3162", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3163() As String
            Get
                Return ResourceManager.GetString("_#3163", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3164() As String
            Get
                Return ResourceManager.GetString("_#3164", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3165() As String
            Get
                Return ResourceManager.GetString("_#3165", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3166() As String
            Get
                Return ResourceManager.GetString("_#3166", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3167() As String
            Get
                Return ResourceManager.GetString("_#3167", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3168() As String
            Get
                Return ResourceManager.GetString("_#3168", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3169() As String
            Get
                Return ResourceManager.GetString("_#3169", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3170() As String
            Get
                Return ResourceManager.GetString("_#3170", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3171() As String
            Get
                Return ResourceManager.GetString("_#3171", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3172() As String
            Get
                Return ResourceManager.GetString("_#3172", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3173() As String
            Get
                Return ResourceManager.GetString("_#3173", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3174() As String
            Get
                Return ResourceManager.GetString("_#3174", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3175() As String
            Get
                Return ResourceManager.GetString("_#3175", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3176() As String
            Get
                Return ResourceManager.GetString("_#3176", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3177() As String
            Get
                Return ResourceManager.GetString("_#3177", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3178() As String
            Get
                Return ResourceManager.GetString("_#3178", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3179() As String
            Get
                Return ResourceManager.GetString("_#3179", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3180() As String
            Get
                Return ResourceManager.GetString("_#3180", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3181() As String
            Get
                Return ResourceManager.GetString("_#3181", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3182() As String
            Get
                Return ResourceManager.GetString("_#3182", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3183() As String
            Get
                Return ResourceManager.GetString("_#3183", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3184() As String
            Get
                Return ResourceManager.GetString("_#3184", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3185() As String
            Get
                Return ResourceManager.GetString("_#3185", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3186() As String
            Get
                Return ResourceManager.GetString("_#3186", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3187() As String
            Get
                Return ResourceManager.GetString("_#3187", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3188() As String
            Get
                Return ResourceManager.GetString("_#3188", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3189() As String
            Get
                Return ResourceManager.GetString("_#3189", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3190() As String
            Get
                Return ResourceManager.GetString("_#3190", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property __3191() As String
            Get
                Return ResourceManager.GetString("_#3191", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
