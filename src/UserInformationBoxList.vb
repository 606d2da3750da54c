''' <summary>
''' An empty class that declares no members or behavior.
''' </summary>
Public Class UserInformationBoxList

End Class
