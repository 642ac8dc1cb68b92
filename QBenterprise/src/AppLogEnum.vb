''' <summary>
''' The kinds of log line writeLogToTalreVo writes; the log filters select on the tag each one gives.
''' </summary>
Public Enum AppLogEnum
    Error_Result
    Success_Result
    Warning_Result
    Failed_Result
    Version_Success
    Version_Failed
    Flag_Success
    Flag_Failed
    App_Warning_result
    App_Info_result
    Default_result
End Enum

Public Enum logTypeConstants
    Information = AppLogEnum.App_Info_result
    Warning = AppLogEnum.Warning_Result
End Enum

Public Enum LOGGING_PRIORITY
    NORMAL = AppLogEnum.Error_Result
    VERY_HIGH = AppLogEnum.Warning_Result
End Enum
