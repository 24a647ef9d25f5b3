''' <summary>
''' Holds a system name plus major, minor and revision version strings, each Nothing until set.
''' </summary>
Public Class NSDSystemCommon
    Public SystemName As String = Nothing
    Public VersionMajorNo As String = Nothing
    Public VersionMinorNo As String = Nothing
    Public VersionRevisionNo As String = Nothing
End Class
