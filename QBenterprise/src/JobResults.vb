''' <summary>
''' Declares two public classes, JobTypeResult and JobStageResult, each with no members.
''' </summary>
Public Class JobTypeResult
End Class

Public Class JobStageResult
End Class
