Namespace My.Resources
Partial Class ObvaLio_2

    ''' <summary>
    ''' Shared, so one culture value serves every property in this class and every caller in the
    ''' application domain. Setting it from one form changes the language of all text fetched
    ''' afterwards, whatever the calling thread's UI culture. While it is Nothing, each lookup below
    ''' uses the calling thread's CurrentUICulture at the moment of the call. Threads with different
    ''' UI cultures can then receive different text for the same property.
    ''' </summary>
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    ''' <summary>
    ''' Every property in this class follows one rule: the digits in the property name are the
    ''' digits in the key. Property __0nnn reads "_#0nnn", so for example __0312 reads "_#0312". The
    ''' run is contiguous from __0312 to __0631, which is 631 - 312 + 1 = 320 properties, each with
    ''' a read-only getter and no setter.
    ''' </summary>
    Friend Shared ReadOnly Property __0312() As String
        Get
            ' The key "_#0312" must match the resource entry name exactly: the leading underscore,
            ' the # sign and all four zero-padded digits. The property name plays no part in the
            ' lookup, so renaming __0312 leaves the text unchanged, while changing the key string
            ' picks a different entry. If the chosen culture has no such entry, the lookup falls
            ' back through parent cultures to the neutral resources. If the key is missing there
            ' too, the result is Nothing, not an exception, so callers that concatenate, measure
            ' or display it must allow for Nothing. If no neutral resources can be found at all,
            ' MissingManifestResourceException is thrown. If the entry holds something other than
            ' a string, InvalidOperationException is thrown.
            Return ResourceManager.GetString("_#0312", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The digits in the key string must stay equal to the digits in the property name. If they
    ''' differ, the property compiles and runs but shows the text of another entry, and nothing
    ''' reports the mismatch.
    ''' </summary>
    Friend Shared ReadOnly Property __0313() As String
        Get
            ' The getter caches nothing. Each read performs a fresh lookup with the culture in
            ' effect at that moment, so a language change takes effect on the next read. A string
            ' a caller already holds keeps the old language until it is read again.
            Return ResourceManager.GetString("_#0313", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0314() As String
        Get
            ' Every getter here takes no parameters and returns whatever GetString gives for its
            ' fixed key. Its only inputs are that key and the value of resourceCulture at the
            ' moment of the read. This is the third property of the run (314 - 312 + 1 = 3).
            Return ResourceManager.GetString("_#0314", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Shared means callers read the property through the class name, as ObvaLio_2.__0315, without
    ''' creating an instance. ReadOnly with only a Get accessor means any assignment to it is
    ''' rejected at compile time rather than at run time.
    ''' </summary>
    Friend Shared ReadOnly Property __0315() As String
        Get
            Return ResourceManager.GetString("_#0315", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Friend limits access to code compiled into the same assembly, so no other assembly can read
    ''' this property.
    ''' </summary>
    Friend Shared ReadOnly Property __0316() As String
        Get
            ' In Visual Basic the & operator treats Nothing as an empty string. If the key were
            ' absent, "Label: " & __0316 would yield "Label: " without an exception, while
            ' __0316.Length would throw NullReferenceException.
            Return ResourceManager.GetString("_#0316", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0317() As String
        Get
            ' An entry stored with empty text returns "", and an absent entry returns Nothing. The
            ' Visual Basic = operator treats these as equal ("" = Nothing is True), so only an Is
            ' Nothing test tells them apart.
            Return ResourceManager.GetString("_#0317", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The properties need no call order. Any of them can be read first, and reading one neither
    ''' requires nor affects reading another.
    ''' </summary>
    Friend Shared ReadOnly Property __0318() As String
        Get
            Return ResourceManager.GetString("_#0318", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0319() As String
        Get
            ' The ResourceManager loads the resources for a culture on first use and keeps them.
            ' The first read for a culture therefore costs more than later reads of any property
            ' under the same culture.
            Return ResourceManager.GetString("_#0319", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' This is the ninth property of the run: 320 - 312 + 1 = 9.
    ''' </summary>
    Friend Shared ReadOnly Property __0320() As String
        Get
            Return ResourceManager.GetString("_#0320", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0321() As String
        Get
            ' A worked fallback: with resourceCulture set to fr-CA, the lookup for "_#0321" tries
            ' fr-CA, then fr, then the neutral resources. The first culture holding the key
            ' supplies the text.
            Return ResourceManager.GetString("_#0321", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0322() As String
        Get
            ' Culture-specific text for this key appears only if the satellite resources for that
            ' culture are deployed with the application. Without them, the lookup falls through to
            ' the neutral text and no error is raised.
            Return ResourceManager.GetString("_#0322", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0323() As String
        Get
            ' Across the whole run the keys go from "_#0312" to "_#0631", with no repeats and no
            ' gaps, so each key is read by exactly one getter. Two getters given the same key
            ' would always return identical text.
            Return ResourceManager.GetString("_#0323", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0324() As String
        Get
            ' The fixed four-digit width makes text order match numeric order, so "_#0324" sorts
            ' before "_#0400". Unpadded keys would not: "_#400" would sort before "_#50" even
            ' though 400 is larger than 50.
            Return ResourceManager.GetString("_#0324", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0325() As String
        Get
            ' The returned String is immutable. A caller that trims, replaces or appends to it
            ' gets a new string, and nothing it does changes what the next read of __0325 returns.
            Return ResourceManager.GetString("_#0325", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0326() As String
        Get
            ' The compiler checks only that the argument is a string literal. Whether the
            ' resources contain "_#0326" is learned only when this getter runs.
            Return ResourceManager.GetString("_#0326", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0327() As String
        Get
            ' A loop that reads this property on every pass repeats the lookup each time. Reading
            ' it once into a local before the loop gives one lookup, but that local will not
            ' follow a change of resourceCulture made during the loop.
            Return ResourceManager.GetString("_#0327", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0328() As String
        Get
            ' The getter reads the shared resourceCulture field once per call. A read that runs at
            ' the same time as a change on another thread resolves against either the old culture
            ' or the new one.
            Return ResourceManager.GetString("_#0328", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0329() As String
        Get
            ' If this property is deleted while callers still use it, the build fails at every
            ' call site. If only the resource key is deleted, the build gives no such signal.
            Return ResourceManager.GetString("_#0329", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0330() As String
        Get
            Return ResourceManager.GetString("_#0330", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0331() As String
        Get
            Return ResourceManager.GetString("_#0331", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0332() As String
        Get
            Return ResourceManager.GetString("_#0332", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0333() As String
        Get
            Return ResourceManager.GetString("_#0333", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0334() As String
        Get
            Return ResourceManager.GetString("_#0334", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0335() As String
        Get
            Return ResourceManager.GetString("_#0335", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0336() As String
        Get
            Return ResourceManager.GetString("_#0336", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' NameOf(ObvaLio_2.__0337) yields "__0337", the property name, not the resource key. Code that
    ''' needs the key string has to use "_#0337" itself.
    ''' </summary>
    Friend Shared ReadOnly Property __0337() As String
        Get
            Return ResourceManager.GetString("_#0337", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0338() As String
        Get
            Return ResourceManager.GetString("_#0338", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0339() As String
        Get
            Return ResourceManager.GetString("_#0339", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0340() As String
        Get
            ' A property value is not a constant expression. It cannot serve as an attribute
            ' argument or as a Const initializer, and any such use has to read the text at run
            ' time.
            Return ResourceManager.GetString("_#0340", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0341() As String
        Get
            Return ResourceManager.GetString("_#0341", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0342() As String
        Get
            Return ResourceManager.GetString("_#0342", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0343() As String
        Get
            Return ResourceManager.GetString("_#0343", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0344() As String
        Get
            Return ResourceManager.GetString("_#0344", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0345() As String
        Get
            Return ResourceManager.GetString("_#0345", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0346() As String
        Get
            Return ResourceManager.GetString("_#0346", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0347() As String
        Get
            Return ResourceManager.GetString("_#0347", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0348() As String
        Get
            Return ResourceManager.GetString("_#0348", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0349() As String
        Get
            ' The class is declared Partial, so all its declarations form one type. Code in any of
            ' them can read or set the Private field resourceCulture, and every getter here
            ' follows that value.
            Return ResourceManager.GetString("_#0349", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0350() As String
        Get
            Return ResourceManager.GetString("_#0350", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0351() As String
        Get
            Return ResourceManager.GetString("_#0351", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0352() As String
        Get
            Return ResourceManager.GetString("_#0352", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0353() As String
        Get
            ' Setting resourceCulture to CultureInfo.InvariantCulture makes this and every other
            ' getter skip the culture-specific resources and read the neutral text directly.
            Return ResourceManager.GetString("_#0353", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0354() As String
        Get
            Return ResourceManager.GetString("_#0354", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0355() As String
        Get
            Return ResourceManager.GetString("_#0355", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0356() As String
        Get
            Return ResourceManager.GetString("_#0356", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0357() As String
        Get
            Return ResourceManager.GetString("_#0357", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0358() As String
        Get
            ' The result depends on the culture in effect. Comparing __0358 against a fixed
            ' literal holds for one language only, and the same comparison fails once the text
            ' comes from a different culture.
            Return ResourceManager.GetString("_#0358", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0359() As String
        Get
            Return ResourceManager.GetString("_#0359", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0360() As String
        Get
            Return ResourceManager.GetString("_#0360", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0361() As String
        Get
            Return ResourceManager.GetString("_#0361", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0362() As String
        Get
            Return ResourceManager.GetString("_#0362", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0363() As String
        Get
            Return ResourceManager.GetString("_#0363", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0364() As String
        Get
            ' The key has no leading or trailing spaces. A key written with an extra space would
            ' be a different name and would not match this entry.
            Return ResourceManager.GetString("_#0364", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0365() As String
        Get
            Return ResourceManager.GetString("_#0365", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0366() As String
        Get
            Return ResourceManager.GetString("_#0366", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0367() As String
        Get
            Return ResourceManager.GetString("_#0367", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0368() As String
        Get
            Return ResourceManager.GetString("_#0368", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0369() As String
        Get
            ' Any exception thrown by GetString surfaces at the expression that read the property,
            ' such as a form's constructor or an event handler. It does not surface here at a
            ' definition site.
            Return ResourceManager.GetString("_#0369", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0370() As String
        Get
            Return ResourceManager.GetString("_#0370", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0371() As String
        Get
            Return ResourceManager.GetString("_#0371", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0372() As String
        Get
            Return ResourceManager.GetString("_#0372", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0373() As String
        Get
            Return ResourceManager.GetString("_#0373", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0374() As String
        Get
            Return ResourceManager.GetString("_#0374", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0375() As String
        Get
            Return ResourceManager.GetString("_#0375", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0376() As String
        Get
            Return ResourceManager.GetString("_#0376", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0377() As String
        Get
            Return ResourceManager.GetString("_#0377", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0378() As String
        Get
            Return ResourceManager.GetString("_#0378", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0379() As String
        Get
            Return ResourceManager.GetString("_#0379", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0380() As String
        Get
            Return ResourceManager.GetString("_#0380", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0381() As String
        Get
            Return ResourceManager.GetString("_#0381", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0382() As String
        Get
            Return ResourceManager.GetString("_#0382", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0383() As String
        Get
            Return ResourceManager.GetString("_#0383", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0384() As String
        Get
            Return ResourceManager.GetString("_#0384", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0385() As String
        Get
            Return ResourceManager.GetString("_#0385", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0386() As String
        Get
            Return ResourceManager.GetString("_#0386", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0387() As String
        Get
            Return ResourceManager.GetString("_#0387", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0388() As String
        Get
            Return ResourceManager.GetString("_#0388", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0389() As String
        Get
            Return ResourceManager.GetString("_#0389", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0390() As String
        Get
            Return ResourceManager.GetString("_#0390", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0391() As String
        Get
            Return ResourceManager.GetString("_#0391", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0392() As String
        Get
            Return ResourceManager.GetString("_#0392", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0393() As String
        Get
            Return ResourceManager.GetString("_#0393", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0394() As String
        Get
            Return ResourceManager.GetString("_#0394", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0395() As String
        Get
            Return ResourceManager.GetString("_#0395", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0396() As String
        Get
            Return ResourceManager.GetString("_#0396", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0397() As String
        Get
            Return ResourceManager.GetString("_#0397", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0398() As String
        Get
            Return ResourceManager.GetString("_#0398", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0399() As String
        Get
            Return ResourceManager.GetString("_#0399", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Worked example of the mapping: __0400 reads key "_#0400". Key "_#400" without the padding
    ''' would be a different, unmatched name and would return Nothing.
    ''' </summary>
    Friend Shared ReadOnly Property __0400() As String
        Get
            ' __0400 is the 89th property (400 - 312 + 1 = 89). Eighty-eight getters come before
            ' it and 231 come after it, ending at __0631.
            Return ResourceManager.GetString("_#0400", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0401() As String
        Get
            Return ResourceManager.GetString("_#0401", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0402() As String
        Get
            Return ResourceManager.GetString("_#0402", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0403() As String
        Get
            Return ResourceManager.GetString("_#0403", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0404() As String
        Get
            Return ResourceManager.GetString("_#0404", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0405() As String
        Get
            Return ResourceManager.GetString("_#0405", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0406() As String
        Get
            Return ResourceManager.GetString("_#0406", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0407() As String
        Get
            Return ResourceManager.GetString("_#0407", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0408() As String
        Get
            Return ResourceManager.GetString("_#0408", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0409() As String
        Get
            Return ResourceManager.GetString("_#0409", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0410() As String
        Get
            Return ResourceManager.GetString("_#0410", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0411() As String
        Get
            Return ResourceManager.GetString("_#0411", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0412() As String
        Get
            Return ResourceManager.GetString("_#0412", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0413() As String
        Get
            Return ResourceManager.GetString("_#0413", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0414() As String
        Get
            Return ResourceManager.GetString("_#0414", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0415() As String
        Get
            Return ResourceManager.GetString("_#0415", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0416() As String
        Get
            Return ResourceManager.GetString("_#0416", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0417() As String
        Get
            Return ResourceManager.GetString("_#0417", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0418() As String
        Get
            Return ResourceManager.GetString("_#0418", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0419() As String
        Get
            Return ResourceManager.GetString("_#0419", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0420() As String
        Get
            Return ResourceManager.GetString("_#0420", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0421() As String
        Get
            ' The parent chain for a specific culture ends at the invariant culture. For fr-BE the
            ' lookup runs fr-BE, then fr, then the neutral resources, and the neutral resources
            ' are the last place a key can be found.
            Return ResourceManager.GetString("_#0421", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0422() As String
        Get
            Return ResourceManager.GetString("_#0422", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0423() As String
        Get
            Return ResourceManager.GetString("_#0423", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0424() As String
        Get
            Return ResourceManager.GetString("_#0424", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0425() As String
        Get
            Return ResourceManager.GetString("_#0425", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0426() As String
        Get
            Return ResourceManager.GetString("_#0426", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0427() As String
        Get
            Return ResourceManager.GetString("_#0427", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0428() As String
        Get
            Return ResourceManager.GetString("_#0428", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0429() As String
        Get
            Return ResourceManager.GetString("_#0429", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0430() As String
        Get
            Return ResourceManager.GetString("_#0430", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0431() As String
        Get
            Return ResourceManager.GetString("_#0431", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0432() As String
        Get
            Return ResourceManager.GetString("_#0432", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0433() As String
        Get
            Return ResourceManager.GetString("_#0433", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0434() As String
        Get
            Return ResourceManager.GetString("_#0434", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0435() As String
        Get
            Return ResourceManager.GetString("_#0435", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0436() As String
        Get
            Return ResourceManager.GetString("_#0436", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0437() As String
        Get
            Return ResourceManager.GetString("_#0437", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0438() As String
        Get
            Return ResourceManager.GetString("_#0438", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0439() As String
        Get
            Return ResourceManager.GetString("_#0439", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0440() As String
        Get
            ' GetString returns the entry's text exactly as stored. It applies no trimming,
            ' formatting or placeholder substitution, so any such processing is the caller's job.
            Return ResourceManager.GetString("_#0440", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0441() As String
        Get
            Return ResourceManager.GetString("_#0441", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0442() As String
        Get
            Return ResourceManager.GetString("_#0442", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0443() As String
        Get
            Return ResourceManager.GetString("_#0443", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0444() As String
        Get
            Return ResourceManager.GetString("_#0444", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0445() As String
        Get
            Return ResourceManager.GetString("_#0445", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0446() As String
        Get
            Return ResourceManager.GetString("_#0446", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0447() As String
        Get
            Return ResourceManager.GetString("_#0447", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0448() As String
        Get
            Return ResourceManager.GetString("_#0448", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0449() As String
        Get
            Return ResourceManager.GetString("_#0449", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0450() As String
        Get
            Return ResourceManager.GetString("_#0450", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0451() As String
        Get
            Return ResourceManager.GetString("_#0451", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0452() As String
        Get
            Return ResourceManager.GetString("_#0452", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0453() As String
        Get
            Return ResourceManager.GetString("_#0453", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0454() As String
        Get
            Return ResourceManager.GetString("_#0454", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0455() As String
        Get
            ' A debugger that evaluates properties runs this getter when it shows the class's
            ' members. Inspecting the class can therefore perform lookups and surface the same
            ' exceptions a normal read would.
            Return ResourceManager.GetString("_#0455", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0456() As String
        Get
            Return ResourceManager.GetString("_#0456", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0457() As String
        Get
            Return ResourceManager.GetString("_#0457", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0458() As String
        Get
            Return ResourceManager.GetString("_#0458", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0459() As String
        Get
            Return ResourceManager.GetString("_#0459", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0460() As String
        Get
            Return ResourceManager.GetString("_#0460", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0461() As String
        Get
            Return ResourceManager.GetString("_#0461", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0462() As String
        Get
            Return ResourceManager.GetString("_#0462", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0463() As String
        Get
            Return ResourceManager.GetString("_#0463", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0464() As String
        Get
            Return ResourceManager.GetString("_#0464", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0465() As String
        Get
            Return ResourceManager.GetString("_#0465", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0466() As String
        Get
            Return ResourceManager.GetString("_#0466", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0467() As String
        Get
            Return ResourceManager.GetString("_#0467", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0468() As String
        Get
            Return ResourceManager.GetString("_#0468", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0469() As String
        Get
            Return ResourceManager.GetString("_#0469", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0470() As String
        Get
            ' __0471 is the 160th property (471 - 312 + 1 = 160), which is exactly halfway through
            ' the 320-property run.
            Return ResourceManager.GetString("_#0470", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0471() As String
        Get
            Return ResourceManager.GetString("_#0471", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0472() As String
        Get
            Return ResourceManager.GetString("_#0472", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0473() As String
        Get
            Return ResourceManager.GetString("_#0473", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0474() As String
        Get
            Return ResourceManager.GetString("_#0474", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0475() As String
        Get
            Return ResourceManager.GetString("_#0475", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0476() As String
        Get
            Return ResourceManager.GetString("_#0476", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0477() As String
        Get
            Return ResourceManager.GetString("_#0477", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0478() As String
        Get
            Return ResourceManager.GetString("_#0478", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0479() As String
        Get
            Return ResourceManager.GetString("_#0479", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0480() As String
        Get
            ' These getters take no culture argument. A caller that needs one entry in a
            ' particular culture, regardless of resourceCulture, cannot get it through this
            ' property.
            Return ResourceManager.GetString("_#0480", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0481() As String
        Get
            Return ResourceManager.GetString("_#0481", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0482() As String
        Get
            Return ResourceManager.GetString("_#0482", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0483() As String
        Get
            Return ResourceManager.GetString("_#0483", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0484() As String
        Get
            Return ResourceManager.GetString("_#0484", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0485() As String
        Get
            Return ResourceManager.GetString("_#0485", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0486() As String
        Get
            Return ResourceManager.GetString("_#0486", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0487() As String
        Get
            Return ResourceManager.GetString("_#0487", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0488() As String
        Get
            Return ResourceManager.GetString("_#0488", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0489() As String
        Get
            Return ResourceManager.GetString("_#0489", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0490() As String
        Get
            Return ResourceManager.GetString("_#0490", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0491() As String
        Get
            Return ResourceManager.GetString("_#0491", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0492() As String
        Get
            Return ResourceManager.GetString("_#0492", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0493() As String
        Get
            Return ResourceManager.GetString("_#0493", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0494() As String
        Get
            Return ResourceManager.GetString("_#0494", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0495() As String
        Get
            Return ResourceManager.GetString("_#0495", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0496() As String
        Get
            Return ResourceManager.GetString("_#0496", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0497() As String
        Get
            Return ResourceManager.GetString("_#0497", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0498() As String
        Get
            Return ResourceManager.GetString("_#0498", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0499() As String
        Get
            Return ResourceManager.GetString("_#0499", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0500() As String
        Get
            ' __0500 is the 189th property (500 - 312 + 1 = 189), and 131 properties follow it
            ' (631 - 500 = 131).
            Return ResourceManager.GetString("_#0500", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0501() As String
        Get
            Return ResourceManager.GetString("_#0501", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0502() As String
        Get
            Return ResourceManager.GetString("_#0502", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0503() As String
        Get
            Return ResourceManager.GetString("_#0503", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0504() As String
        Get
            Return ResourceManager.GetString("_#0504", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0505() As String
        Get
            Return ResourceManager.GetString("_#0505", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0506() As String
        Get
            Return ResourceManager.GetString("_#0506", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0507() As String
        Get
            Return ResourceManager.GetString("_#0507", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0508() As String
        Get
            Return ResourceManager.GetString("_#0508", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0509() As String
        Get
            Return ResourceManager.GetString("_#0509", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0510() As String
        Get
            Return ResourceManager.GetString("_#0510", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0511() As String
        Get
            Return ResourceManager.GetString("_#0511", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0512() As String
        Get
            Return ResourceManager.GetString("_#0512", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0513() As String
        Get
            Return ResourceManager.GetString("_#0513", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0514() As String
        Get
            Return ResourceManager.GetString("_#0514", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0515() As String
        Get
            Return ResourceManager.GetString("_#0515", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0516() As String
        Get
            Return ResourceManager.GetString("_#0516", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0517() As String
        Get
            Return ResourceManager.GetString("_#0517", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0518() As String
        Get
            Return ResourceManager.GetString("_#0518", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0519() As String
        Get
            Return ResourceManager.GetString("_#0519", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0520() As String
        Get
            ' The four-digit form allows keys up to "_#9999". The run uses 320 of them, from 0312
            ' to 0631.
            Return ResourceManager.GetString("_#0520", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0521() As String
        Get
            Return ResourceManager.GetString("_#0521", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0522() As String
        Get
            Return ResourceManager.GetString("_#0522", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0523() As String
        Get
            Return ResourceManager.GetString("_#0523", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0524() As String
        Get
            Return ResourceManager.GetString("_#0524", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0525() As String
        Get
            Return ResourceManager.GetString("_#0525", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0526() As String
        Get
            Return ResourceManager.GetString("_#0526", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0527() As String
        Get
            Return ResourceManager.GetString("_#0527", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0528() As String
        Get
            Return ResourceManager.GetString("_#0528", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0529() As String
        Get
            Return ResourceManager.GetString("_#0529", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0530() As String
        Get
            ' The getter keeps no local or instance state, so reads of it and of the other getters
            ' do not interfere with one another. Whether concurrent reads are allowed rests on the
            ' resource lookup itself.
            Return ResourceManager.GetString("_#0530", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0531() As String
        Get
            Return ResourceManager.GetString("_#0531", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0532() As String
        Get
            Return ResourceManager.GetString("_#0532", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0533() As String
        Get
            Return ResourceManager.GetString("_#0533", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0534() As String
        Get
            Return ResourceManager.GetString("_#0534", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0535() As String
        Get
            Return ResourceManager.GetString("_#0535", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0536() As String
        Get
            Return ResourceManager.GetString("_#0536", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0537() As String
        Get
            Return ResourceManager.GetString("_#0537", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0538() As String
        Get
            Return ResourceManager.GetString("_#0538", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0539() As String
        Get
            Return ResourceManager.GetString("_#0539", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0540() As String
        Get
            ' If a caller passes this text to String.Format as the format string, braces that do
            ' not match the caller's arguments throw FormatException at the caller. The getter
            ' only returns the text.
            Return ResourceManager.GetString("_#0540", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0541() As String
        Get
            Return ResourceManager.GetString("_#0541", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0542() As String
        Get
            Return ResourceManager.GetString("_#0542", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0543() As String
        Get
            Return ResourceManager.GetString("_#0543", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0544() As String
        Get
            Return ResourceManager.GetString("_#0544", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0545() As String
        Get
            Return ResourceManager.GetString("_#0545", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0546() As String
        Get
            Return ResourceManager.GetString("_#0546", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0547() As String
        Get
            Return ResourceManager.GetString("_#0547", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0548() As String
        Get
            Return ResourceManager.GetString("_#0548", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0549() As String
        Get
            Return ResourceManager.GetString("_#0549", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0550() As String
        Get
            ' __0550 is the 239th property (550 - 312 + 1 = 239), and 81 properties follow it.
            Return ResourceManager.GetString("_#0550", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0551() As String
        Get
            Return ResourceManager.GetString("_#0551", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0552() As String
        Get
            Return ResourceManager.GetString("_#0552", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0553() As String
        Get
            Return ResourceManager.GetString("_#0553", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0554() As String
        Get
            Return ResourceManager.GetString("_#0554", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0555() As String
        Get
            Return ResourceManager.GetString("_#0555", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0556() As String
        Get
            Return ResourceManager.GetString("_#0556", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0557() As String
        Get
            Return ResourceManager.GetString("_#0557", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0558() As String
        Get
            Return ResourceManager.GetString("_#0558", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0559() As String
        Get
            Return ResourceManager.GetString("_#0559", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0560() As String
        Get
            ' resourceCulture holds a CultureInfo object, so no culture name is parsed at lookup.
            ' An unknown culture name fails where the CultureInfo is created, before any getter
            ' runs.
            Return ResourceManager.GetString("_#0560", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0561() As String
        Get
            Return ResourceManager.GetString("_#0561", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0562() As String
        Get
            Return ResourceManager.GetString("_#0562", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0563() As String
        Get
            Return ResourceManager.GetString("_#0563", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0564() As String
        Get
            Return ResourceManager.GetString("_#0564", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0565() As String
        Get
            Return ResourceManager.GetString("_#0565", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0566() As String
        Get
            Return ResourceManager.GetString("_#0566", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0567() As String
        Get
            Return ResourceManager.GetString("_#0567", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0568() As String
        Get
            Return ResourceManager.GetString("_#0568", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0569() As String
        Get
            Return ResourceManager.GetString("_#0569", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0570() As String
        Get
            ' Every getter reads the same culture field, so at any one moment all of them resolve
            ' against the same culture. Mixed languages on one screen come only from strings read
            ' at different times.
            Return ResourceManager.GetString("_#0570", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0571() As String
        Get
            Return ResourceManager.GetString("_#0571", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0572() As String
        Get
            Return ResourceManager.GetString("_#0572", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0573() As String
        Get
            Return ResourceManager.GetString("_#0573", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0574() As String
        Get
            Return ResourceManager.GetString("_#0574", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0575() As String
        Get
            Return ResourceManager.GetString("_#0575", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0576() As String
        Get
            Return ResourceManager.GetString("_#0576", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0577() As String
        Get
            Return ResourceManager.GetString("_#0577", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0578() As String
        Get
            Return ResourceManager.GetString("_#0578", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0579() As String
        Get
            Return ResourceManager.GetString("_#0579", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0580() As String
        Get
            ' __0580 is the 269th property (580 - 312 + 1 = 269).
            Return ResourceManager.GetString("_#0580", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0581() As String
        Get
            Return ResourceManager.GetString("_#0581", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0582() As String
        Get
            Return ResourceManager.GetString("_#0582", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0583() As String
        Get
            Return ResourceManager.GetString("_#0583", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0584() As String
        Get
            Return ResourceManager.GetString("_#0584", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0585() As String
        Get
            Return ResourceManager.GetString("_#0585", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0586() As String
        Get
            Return ResourceManager.GetString("_#0586", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0587() As String
        Get
            Return ResourceManager.GetString("_#0587", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0588() As String
        Get
            Return ResourceManager.GetString("_#0588", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0589() As String
        Get
            Return ResourceManager.GetString("_#0589", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0590() As String
        Get
            Return ResourceManager.GetString("_#0590", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0591() As String
        Get
            Return ResourceManager.GetString("_#0591", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0592() As String
        Get
            Return ResourceManager.GetString("_#0592", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0593() As String
        Get
            Return ResourceManager.GetString("_#0593", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0594() As String
        Get
            Return ResourceManager.GetString("_#0594", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0595() As String
        Get
            Return ResourceManager.GetString("_#0595", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0596() As String
        Get
            Return ResourceManager.GetString("_#0596", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0597() As String
        Get
            Return ResourceManager.GetString("_#0597", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0598() As String
        Get
            Return ResourceManager.GetString("_#0598", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0599() As String
        Get
            Return ResourceManager.GetString("_#0599", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0600() As String
        Get
            ' __0600 is the 289th property (600 - 312 + 1 = 289), and only 31 properties follow it
            ' (631 - 600 = 31).
            Return ResourceManager.GetString("_#0600", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0601() As String
        Get
            Return ResourceManager.GetString("_#0601", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0602() As String
        Get
            Return ResourceManager.GetString("_#0602", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0603() As String
        Get
            Return ResourceManager.GetString("_#0603", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0604() As String
        Get
            Return ResourceManager.GetString("_#0604", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0605() As String
        Get
            Return ResourceManager.GetString("_#0605", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0606() As String
        Get
            Return ResourceManager.GetString("_#0606", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0607() As String
        Get
            Return ResourceManager.GetString("_#0607", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0608() As String
        Get
            Return ResourceManager.GetString("_#0608", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0609() As String
        Get
            Return ResourceManager.GetString("_#0609", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0610() As String
        Get
            Return ResourceManager.GetString("_#0610", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0611() As String
        Get
            Return ResourceManager.GetString("_#0611", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0612() As String
        Get
            Return ResourceManager.GetString("_#0612", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0613() As String
        Get
            Return ResourceManager.GetString("_#0613", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0614() As String
        Get
            Return ResourceManager.GetString("_#0614", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0615() As String
        Get
            Return ResourceManager.GetString("_#0615", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0616() As String
        Get
            Return ResourceManager.GetString("_#0616", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0617() As String
        Get
            Return ResourceManager.GetString("_#0617", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0618() As String
        Get
            Return ResourceManager.GetString("_#0618", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0619() As String
        Get
            Return ResourceManager.GetString("_#0619", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0620() As String
        Get
            ' From __0620 through __0631 there are twelve properties left in the run (631 - 620 +
            ' 1 = 12).
            Return ResourceManager.GetString("_#0620", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0621() As String
        Get
            Return ResourceManager.GetString("_#0621", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0622() As String
        Get
            Return ResourceManager.GetString("_#0622", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0623() As String
        Get
            Return ResourceManager.GetString("_#0623", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0624() As String
        Get
            Return ResourceManager.GetString("_#0624", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0625() As String
        Get
            Return ResourceManager.GetString("_#0625", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0626() As String
        Get
            Return ResourceManager.GetString("_#0626", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0627() As String
        Get
            Return ResourceManager.GetString("_#0627", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0628() As String
        Get
            Return ResourceManager.GetString("_#0628", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property __0629() As String
        Get
            Return ResourceManager.GetString("_#0629", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' This is the second-to-last property, 319th of 320 (630 - 312 + 1 = 319). Only __0631 follows
    ''' it.
    ''' </summary>
    Friend Shared ReadOnly Property __0630() As String
        Get
            Return ResourceManager.GetString("_#0630", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Last property of the run. A new entry continuing the sequence would be __0632 reading
    ''' "_#0632", with the key added to the neutral resources so that every culture has a fallback.
    ''' </summary>
    Friend Shared ReadOnly Property __0631() As String
        Get
            ' Like every getter here, this passes resourceCulture on each call, so the result
            ' follows any change to that field made after startup.
            Return ResourceManager.GetString("_#0631", resourceCulture)
        End Get
    End Property

End Class
End Namespace
