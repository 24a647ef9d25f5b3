' Plain holder for a system name and three version parts, each Nothing until assigned.
Option Strict On
Option Explicit On

Public Class CYRIBEXSystemCommon
    Public SystemName As String = Nothing
    Public VersionMajorNo As String = Nothing
    Public VersionMinorNo As String = Nothing
    Public VersionRevisionNo As String = Nothing
End Class
