' Creates one Windows shortcut per game profile found next to a chosen executable. The user first
' picks the executable and a destination folder with the two dialog buttons, which store their
' choices in shared fields. The third button checks both choices and then calls readProfiles.
' readProfiles loads each XML profile from the UserProfiles folder and passes its game name to
' createShortcut. createShortcut writes a .lnk file that starts the executable with that profile
' as an argument.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows
Imports System.Windows.Documents


Class MainWindow

    ''' <summary>
    ''' Set only by Button1_Click; it is also the target path of every shortcut and gives the
    ''' working directory.
    ''' </summary>
    Dim appPath As String
    Dim profilesPath As String
    ''' <summary>
    ''' Set only by Button2_Click; shortcuts are written directly into this folder.
    ''' </summary>
    Dim destinationPath As String
    ''' <summary>
    ''' A single document shared by all profiles; each Load replaces the previous file's contents.
    ''' </summary>
    Dim profileXML As New Xml.XmlDocument

    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

    End Sub

    Private Sub link_Click(sender As Object, e As RoutedEventArgs) Handles link.MouseUp
        System.Diagnostics.Process.Start("http://www.tormeria.example/")

    End Sub

    Private Sub Button1_Click(sender As Object, e As RoutedEventArgs) Handles Button1.Click
        Dim openFileDlg = New Microsoft.Win32.OpenFileDialog()
        openFileDlg.Title = "Select TeknoParrotUi executable"
        ' Default file extension
        openFileDlg.DefaultExt = ".exe"
        ' Filter files by extension
        openFileDlg.Filter = "Application (.exe)|*.exe"
        ' When the user picks a .lnk file, FileName gives the file it points to instead of the
        ' shortcut itself.
        openFileDlg.DereferenceLinks = True
        Dim result = openFileDlg.ShowDialog()
        If result = True Then
            appPath = openFileDlg.FileName
            Label_appPath.Content = openFileDlg.FileName
        End If


    End Sub

    Private Sub Button2_Click(sender As Object, e As RoutedEventArgs) Handles Button2.Click

        Dim folderDlg As New System.Windows.Forms.FolderBrowserDialog()
        folderDlg.Description = "Select the destination folder"
        If folderDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            destinationPath = folderDlg.SelectedPath
            Label_destinationPath.Content = folderDlg.SelectedPath
        End If

    End Sub

    Private Sub Button3_Click(sender As Object, e As RoutedEventArgs) Handles Button3.Click
        ' In Visual Basic, a Nothing string equals "", so this also catches the case where no file
        ' was ever chosen.
        If appPath = "" Then
            MessageBox.Show("Please select 'TeknoParrotUI.exe' application!", "Attention", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If
        If destinationPath = "" Then
            MessageBox.Show("Please select a destination folder!", "Attention", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If

        readProfiles()
    End Sub

    Private Sub readProfiles()
        ' The profiles folder must sit next to the executable, for example C:\Games\App.exe gives
        ' C:\Games\UserProfiles.
        profilesPath = System.IO.Path.GetDirectoryName(appPath) & "\UserProfiles"

        If Not IO.Directory.Exists(profilesPath) Then
            MessageBox.Show("No 'UserProfiles' folder found (" & profilesPath & ")" & Environment.NewLine & Environment.NewLine & "Please run and config TeknoParrotUI first!", "Attention", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If

        Dim profileFiles = IO.Directory.GetFiles(profilesPath, "*.xml", IO.SearchOption.TopDirectoryOnly)

        If profileFiles.Length = 0 Then
            MessageBox.Show("No profiles found in 'UserProfiles' folder (" & profilesPath & ")" & Environment.NewLine & Environment.NewLine & "Please run and config TeknoParrotUI first!", "Attention", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If

        ' Counts only profiles whose shortcut was created; failed profiles are not counted.
        Dim i As Integer

        For Each xmlFile In profileFiles
            Try
                profileXML.Load(xmlFile)
                ' If the GameName node is missing, SelectSingleNode returns Nothing, and the
                ' resulting exception skips this profile through the Catch below.
                Dim gameName = profileXML.SelectSingleNode("GameProfile/GameName").InnerText

                createShortcut(xmlFile, gameName)
                i += 1
            Catch ex As Exception
                MessageBox.Show("Error while reading this profile: " & xmlFile & Environment.NewLine & Environment.NewLine & "This profile will be ignored.", "Attention", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End Try


        Next
        MessageBox.Show(i.ToString & " shortcuts created!", "Information", MessageBoxButton.OK, MessageBoxImage.Information)
    End Sub

    Private Sub createShortcut(profilePath As String, gameName As String)

        Dim WshShell As New IWshRuntimeLibrary.WshShell
        Dim shortcutPath As String
        Dim MyShortcut As IWshRuntimeLibrary.IWshShortcut

        ' Two profiles with the same game name map to the same .lnk, so the later one overwrites
        ' the earlier one, yet both add to the count.
        shortcutPath = destinationPath & "\" & RemoveIllegalFileNameChars(gameName, " ") & ".lnk"

        MyShortcut = CType(WshShell.CreateShortcut(shortcutPath), IWshRuntimeLibrary.IWshShortcut)

        MyShortcut.TargetPath = appPath
        ' The profile path is quoted so that paths containing spaces stay a single argument.
        MyShortcut.Arguments = " --profile=""" & profilePath & """"
        MyShortcut.WorkingDirectory = System.IO.Path.GetDirectoryName(appPath)
        MyShortcut.Description = "TeknoParrot shortcut generator - tormeRia"
        MyShortcut.Save()
    End Sub

    Private Function RemoveIllegalFileNameChars(input As String, Optional replacement As String = "") As String
        ' Builds a regex character class from every character Windows forbids in file names; with
        ' a replacement of " ", "Race: Pro?" becomes "Race  Pro ".
        Dim regexSearch = New String(System.IO.Path.GetInvalidFileNameChars())
        Dim r = New Regex(String.Format("[{0}]", Regex.Escape(regexSearch)))
        Return r.Replace(input, replacement)
    End Function
End Class
