''' <summary>
''' Level of a log message; a smaller value is more important. Names of one meaning share one
''' value. The settings keep the level as a Byte (default 8 = Info).
''' </summary>
Public Enum LogLevelEnum As Byte
    AlwaysShow = 0
    Exception = 1
    enExeption = Exception
    [Error] = 2
    Err = [Error]
    Fehler = [Error]
    LOGLEVEL_ERROR = [Error]
    Warning = 4
    Warn = Warning
    Warnung = Warning
    LOGLEVEL_WARN = Warning
    Info = 8
    Info_8 = Info
    Information = Info
    NormalInfo = Info
    enInfo = Info
    allg = Info
    tip = Info
    Release = Info
    LogOnly = Info
    Debug = 16
    MasterOnly = Debug
    Trace = 32
End Enum
