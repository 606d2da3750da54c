' Stand-in for the COM library IWshRuntimeLibrary (Windows Script Host), which this host does not
' have. Only what frmMain.CreateShortCut calls: a shortcut whose Save writes a small text file
' naming its values at the given path.
Imports System.IO

Namespace Global.IWshRuntimeLibrary

    Public Class WshShellClass
        Public Function CreateShortcut(ByVal PathLink As String) As Object
            Return New IWshShortcut(PathLink)
        End Function
    End Class

    Public Class IWshShortcut
        Private ReadOnly _FullName As String
        Public Property TargetPath As String
        Public Property WindowStyle As Integer
        Public Property Description As String
        Public Property WorkingDirectory As String
        Public Property IconLocation As String

        Public Sub New(ByVal PathLink As String)
            _FullName = PathLink
        End Sub

        Public Sub Save()
            File.WriteAllLines(_FullName, New String() {"[Shortcut]", "TargetPath=" & TargetPath, "WindowStyle=" & WindowStyle, _
                "Description=" & Description, "WorkingDirectory=" & WorkingDirectory, "IconLocation=" & IconLocation})
        End Sub
    End Class

End Namespace
