Option Explicit On

Imports System
Public Class OwnDefineDataType

    ''' <summary>
    ''' Plain value type grouping one user's profile and connection details. Assigning it copies
    ''' every field, and Picture holds an Image reference.
    ''' </summary>
    Public Structure UserInformation
        Public Name As String
        Public SecondName As String
        Public PortNo As Integer
        Public PortIP As String
        Public Age As Integer
        Public Gender As String
        Public Department As String
        Public Picture As Image
        Public MACAddress As String
        Public ComputerName As String
        Public PassWord As String
    End Structure

End Class
