' Stand-in for the Windows Script Host Object Model (IWshRuntimeLibrary), a COM library of
' Windows, compiled only where that library can't be referenced. It holds just the members
' that MainWindow.createShortcut calls. Save writes the shortcut's fields as plain text lines
' to the file named in CreateShortcut, not a real .lnk shortcut.
Namespace Global.IWshRuntimeLibrary

    Public Class WshShell

        Public Function CreateShortcut(PathLink As String) As Object
            Return New IWshShortcut(PathLink)
        End Function

    End Class

    Public Class IWshShortcut

        Private ReadOnly fullName As String

        Public Property TargetPath As String
        Public Property Arguments As String
        Public Property WorkingDirectory As String
        Public Property Description As String

        Friend Sub New(pathLink As String)
            fullName = pathLink
        End Sub

        Public Sub Save()
            IO.File.WriteAllLines(fullName, {"TargetPath=" & TargetPath, "Arguments=" & Arguments,
                                            "WorkingDirectory=" & WorkingDirectory, "Description=" & Description})
        End Sub

    End Class

End Namespace
