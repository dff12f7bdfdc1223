''' <summary>
''' Holds the program's persisted settings as public module fields with built-in defaults and moves
''' them to and from ModDataConfig by name. ChargesToutesVariables passes each field's current value
''' so that names absent from the file are seeded with these defaults. SauveToutesVariables writes
''' every field back, then saves the file once.
''' </summary>
Module ModDataConfigVariables
    ''' <summary>
    ''' With an empty default, LoadConfig stores an empty string for these paths until a real one is
    ''' saved, and an empty stored value is read back as missing.
    ''' </summary>
    Public PathSave As String = ""
    Public PathLoad As String = ""
    Public FileInput As String = ""

    ''' <summary>
    ''' Boolean fields are stored through ToString as the text True or False.
    ''' </summary>
    Public OpenAuto As Boolean = False
    Public OptionsOuvert As Boolean = True
    Public AffSpeed As Boolean = True
    Public AffAltitude As Boolean = True
    Public AffSat As Boolean = True

    Public AffCourse As Boolean = True
    Public AffFlightTime As Boolean = True
    Public AffVoltage As Boolean = True
    Public AffRCQuality As Boolean = True
    Public AffCompass As Boolean = True
    Public AffNickAngle As Boolean = True
    Public AffRollAngle As Boolean = True
    Public AffNCFlag As Boolean = True
    Public AffTargetBearing As Boolean = True
    Public AffTargetDistance As Boolean = True
    Public AffRCSticks As Boolean = True
    Public AffGPSSticks As Boolean = True
    Public AffExportCSV As Boolean = False
    ''' <summary>
    ''' Neither routine below loads or saves this field.
    ''' </summary>
    Public DistanceMaxErreur As Integer = 100
    ''' <summary>
    ''' Each field is passed to LoadConfig as its own default and assigned from the Object result
    ''' through late-bound conversion; defaults seeded here stay in memory until SauveConfig runs.
    ''' </summary>
    Public Sub ChargesToutesVariables()
        PathSave = LoadConfig(PathSave, "PathSave")
        PathLoad = LoadConfig(PathLoad, "PathLoad")
        FileInput = LoadConfig(FileInput, "FileInput")
        OpenAuto = LoadConfig(OpenAuto, "OpenAuto")
        OptionsOuvert = LoadConfig(OptionsOuvert, "OptionsOuvert")
        AffSpeed = LoadConfig(AffSpeed, "AffSpeed")
        AffAltitude = LoadConfig(AffAltitude, "AffAltitude")
        AffSat = LoadConfig(AffSat, "AffSat")
        AffCourse = LoadConfig(AffCourse, "AffCourse")
        AffFlightTime = LoadConfig(AffFlightTime, "AffFlightTime")
        AffVoltage = LoadConfig(AffVoltage, "AffVoltage")
        AffRCQuality = LoadConfig(AffRCQuality, "AffRCQuality")
        AffCompass = LoadConfig(AffCompass, "AffCompass")
        AffNickAngle = LoadConfig(AffNickAngle, "AffNickAngle")
        AffRollAngle = LoadConfig(AffRollAngle, "AffRollAngle")
        AffNCFlag = LoadConfig(AffNCFlag, "AffNCFlag")
        AffTargetBearing = LoadConfig(AffTargetBearing, "AffTargetBearing")
        AffTargetDistance = LoadConfig(AffTargetDistance, "AffTargetDistance")
        AffRCSticks = LoadConfig(AffRCSticks, "AffRCSticks")
        AffGPSSticks = LoadConfig(AffGPSSticks, "AffGPSSticks")
        AffExportCSV = LoadConfig(AffExportCSV, "AffExportCSV")
        ' LangueTrad goes through LoadConfig like the rest; its runtime type picks the conversion
        ' branch there.
        LangueTrad = LoadConfig(LangueTrad, "LangueTrad")
    End Sub
    Public Sub SauveToutesVariables()
        ' Each SaveConfig call only updates its row in memory.
        SaveConfig(PathSave, "PathSave")
        SaveConfig(PathLoad, "PathLoad")
        SaveConfig(FileInput, "FileInput")
        SaveConfig(OpenAuto, "OpenAuto")
        SaveConfig(OptionsOuvert, "OptionsOuvert")
        SaveConfig(AffSpeed, "AffSpeed")
        SaveConfig(AffAltitude, "AffAltitude")
        SaveConfig(AffSat, "AffSat")
        SaveConfig(AffCourse, "AffCourse")
        SaveConfig(AffFlightTime, "AffFlightTime")
        SaveConfig(AffVoltage, "AffVoltage")
        SaveConfig(AffRCQuality, "AffRCQuality")
        SaveConfig(AffCompass, "AffCompass")
        SaveConfig(AffNickAngle, "AffNickAngle")
        SaveConfig(AffRollAngle, "AffRollAngle")
        SaveConfig(AffNCFlag, "AffNCFlag")
        SaveConfig(AffTargetBearing, "AffTargetBearing")
        SaveConfig(AffTargetDistance, "AffTargetDistance")
        SaveConfig(AffRCSticks, "AffRCSticks")
        SaveConfig(AffGPSSticks, "AffGPSSticks")
        SaveConfig(AffExportCSV, "AffExportCSV")
        SaveConfig(LangueTrad, "LangueTrad")
        ' One write covers all the rows updated above.
        SauveConfig()
    End Sub

End Module
