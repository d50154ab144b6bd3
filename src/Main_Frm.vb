' A form watches a folder tree chosen at startup and lights one of four panels for each kind of
' file event: changed, created, deleted or renamed. Before asking for the folder, Load writes a
' version string to the current user's registry. It then downloads a version file into the temp
' folder and compares the two, offering to open a web page when they differ. Each event handler
' steps its own counter through four shades on its panel and paints the other three panels black,
' so only the panel of the latest event kind is lit. Dragging with the left button moves the form,
' and double-clicking the fourth panel ends the program.
Imports System.IO

Public Class Main_Frm
    Private FolderTemp As String = Environment.GetEnvironmentVariable("temp")
    ''' <summary>
    ''' Each counter stays in 0 to 3 and picks the shade its panel gets on the next event; the fifth
    ''' event of a kind shows White again.
    ''' </summary>
    Private valColorChanged As Integer = 0
    Private valColorCreated As Integer = 0
    Private valColorDeleted As Integer = 0
    Private valColorRenamed As Integer = 0
    ''' <summary>
    ''' Holds the negated point inside the form where the last mouse press happened.
    ''' </summary>
    Private mouseOffset As Point
    ''' <summary>
    ''' This value is written to the registry and compared with the downloaded text, so it is the
    ''' local version.
    ''' </summary>
    Private VersionUpdt As String = "0"
    Private NameSoft As String = "SurveyColor"
    ''' <summary>
    ''' Declared as Integer, so the downloaded text is converted to a number on assignment; text
    ''' that is not numeric throws and ends in the Catch of the update check.
    ''' </summary>
    Private VerifUpdateWeb As Integer
    Private AdressFihUpdt As String = "http://updates.example/2013/updatSurveyColor.ini"
    Private NameFihUpdtSave As String = "updatSurveyColor.ini"
    Private SiteUpdt As String = "http://updates.example/?page_id=42"

    Public Sub New()
        InitializeComponent()
        AddHandler MouseDown, AddressOf Main_Frm_MouseDown
    End Sub

    Private Sub Main_Frm_MouseDown(sender As Object, e As MouseEventArgs)
        ' Negated so that adding it to the screen cursor gives the form's corner. For example, a
        ' press at (30,10) with the cursor later at (500,300) puts the form at (470,290), keeping
        ' the grabbed point under the cursor.
        mouseOffset = New Point(-e.X, -e.Y)
    End Sub

    Private Sub Main_Frm_MouseMove(sender As Object, e As MouseEventArgs) Handles MyBase.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' MousePosition is in screen coordinates, unlike e.X and e.Y, which are relative to
            ' the form.
            Dim mousePos As Point = MousePosition
            mousePos.Offset(mouseOffset.X, mouseOffset.Y)
            Location = mousePos
        End If
    End Sub

    Private Sub Main_Frm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The registry value must be written first, because UpdateVerif reads it back for the
        ' comparison.
        CreaUpdate()
        UpdateVerif()

        Dim Message As String = "Direction à surveiller"
        Dim Defaut As String = "c:\"
        Dim Titre As String = "SurveyColor"

        Dim Resultat As String = InputBox(Message, Titre, Defaut)

        ' InputBox returns an empty string both for Cancel and for an empty entry, and both end
        ' the program.
        If Resultat = "" Then
            Application.Exit()
            Exit Sub
        End If

        ' A folder that does not exist is refused by the watcher: say so and end, as Cancel does.
        Try
            Watch(Resultat, "*.*")
        Catch ex As ArgumentException
            MsgBox(ex.Message, MsgBoxStyle.Critical, Titre)
            Application.Exit()
        End Try
    End Sub

    Public Sub Watch(ByVal sPath As String, Optional ByVal sFilter As String = "*.*")
        ' The FileSystemWatcher constructor raises ArgumentException for a folder that does not
        ' exist, which Load catches.
        With New FileSystemWatcher(sPath, sFilter)
            ' Events are raised on the form's thread, which owns the panels and the counters.
            .SynchronizingObject = Me
            ' Hook up the events
            AddHandler .Changed, AddressOf OnChanged
            AddHandler .Created, AddressOf OnCreated
            AddHandler .Deleted, AddressOf OnDeleted
            AddHandler .Renamed, AddressOf OnRenamed
            AddHandler .Error, AddressOf OnError

            ' Include subdirectories
            .IncludeSubdirectories = True
            ' Begin watching
            .EnableRaisingEvents = True
        End With
    End Sub

    Public Sub OnChanged(ByVal source As Object, ByVal e As FileSystemEventArgs)
        ' The shades cycle White, DimGray, Silver, Gainsboro, so successive events of one kind
        ' stay visible even on the same panel.
        If valColorChanged = 0 Then
            valColorChanged = 1
            picCol_1.BackColor = Color.White
        ElseIf valColorChanged = 1 Then
            valColorChanged = 2
            picCol_1.BackColor = Color.DimGray
        ElseIf valColorChanged = 2 Then
            valColorChanged = 3
            picCol_1.BackColor = Color.Silver
        ElseIf valColorChanged = 3 Then
            valColorChanged = 0
            picCol_1.BackColor = Color.Gainsboro
        End If

        ' Blackening the other panels leaves this one as the only lit indicator.
        picCol_2.BackColor = Color.Black
        picCol_3.BackColor = Color.Black
        picCol_4.BackColor = Color.Black
    End Sub

    Public Sub OnCreated(ByVal source As Object, ByVal e As FileSystemEventArgs)
        If valColorCreated = 0 Then
            valColorCreated = 1
            picCol_2.BackColor = Color.White
        ElseIf valColorCreated = 1 Then
            valColorCreated = 2
            picCol_2.BackColor = Color.DimGray
        ElseIf valColorCreated = 2 Then
            valColorCreated = 3
            picCol_2.BackColor = Color.Silver
        ElseIf valColorCreated = 3 Then
            valColorCreated = 0
            picCol_2.BackColor = Color.Gainsboro
        End If

        picCol_1.BackColor = Color.Black
        picCol_3.BackColor = Color.Black
        picCol_4.BackColor = Color.Black
    End Sub

    ''' <summary>
    ''' This handler follows the same four-shade scheme as the other handlers, here for the third
    ''' panel.
    ''' </summary>
    Public Sub OnDeleted(ByVal source As Object, ByVal e As FileSystemEventArgs)
        If valColorDeleted = 0 Then
            valColorDeleted = 1
            picCol_3.BackColor = Color.White
        ElseIf valColorDeleted = 1 Then
            valColorDeleted = 2
            picCol_3.BackColor = Color.DimGray
        ElseIf valColorDeleted = 2 Then
            valColorDeleted = 3
            picCol_3.BackColor = Color.Silver
        ElseIf valColorDeleted = 3 Then
            valColorDeleted = 0
            picCol_3.BackColor = Color.Gainsboro
        End If

        picCol_1.BackColor = Color.Black
        picCol_2.BackColor = Color.Black
        picCol_4.BackColor = Color.Black
    End Sub

    ''' <summary>
    ''' Renames get their own event-args type, but the handling follows the same pattern and uses
    ''' the fourth panel.
    ''' </summary>
    Public Sub OnRenamed(ByVal source As Object, ByVal e As RenamedEventArgs)
        If valColorRenamed = 0 Then
            valColorRenamed = 1
            picCol_4.BackColor = Color.White
        ElseIf valColorRenamed = 1 Then
            valColorRenamed = 2
            picCol_4.BackColor = Color.DimGray
        ElseIf valColorRenamed = 2 Then
            valColorRenamed = 3
            picCol_4.BackColor = Color.Silver
        ElseIf valColorRenamed = 3 Then
            valColorRenamed = 0
            picCol_4.BackColor = Color.Gainsboro
        End If

        picCol_1.BackColor = Color.Black
        picCol_2.BackColor = Color.Black
        picCol_3.BackColor = Color.Black
    End Sub

    ''' <summary>
    ''' The fourth panel doubles as the exit control.
    ''' </summary>
    Private Sub picCol_4_DoubleClick(sender As Object, e As EventArgs) Handles picCol_4.DoubleClick
        Application.Exit()
    End Sub

    Private Sub CreaUpdate()
        Try
            Dim regKey As Microsoft.Win32.RegistryKey
            ' CreateSubKey opens the key or creates it. Any failure here is swallowed so that
            ' startup continues.
            regKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\" & NameSoft)
            regKey.SetValue("VerifUpdate", VersionUpdt, Microsoft.Win32.RegistryValueKind.String)
            regKey.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub UpdateVerif()
        ' An earlier copy is removed so that the file read below can only come from this download.
        If IO.File.Exists(FolderTemp & "\" & NameFihUpdtSave) Then
            FileSystem.Kill(FolderTemp & "\" & NameFihUpdtSave)
        End If

        Try
            My.Computer.Network.DownloadFile(AdressFihUpdt, FolderTemp & "\" & NameFihUpdtSave)

            Using sr As New System.IO.StreamReader(FolderTemp & "\" & NameFihUpdtSave, System.Text.Encoding.Default)

                VerifUpdateWeb = sr.ReadToEnd()
            End Using

            Dim VerifUpdate As String = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\" & NameSoft, "VerifUpdate", Nothing)
            ' Example: a file holding 1 against the registry value "0" differs and prompts; a file
            ' holding 0 does not.
            If (VerifUpdateWeb <> VerifUpdate) Then
                AnnonceUpdate()
            End If
        Catch ex As Exception
            ' On any failure, such as no network or unreadable content, an empty file is left in
            ' the temp folder and no prompt is shown.
            IO.File.Create(FolderTemp & "\" & NameFihUpdtSave).Close()
        End Try
    End Sub

    ''' <summary>
    ''' This method matches UpdateVerif except that it also tells the user when the versions match.
    ''' </summary>
    Private Sub UpdateVerifClik()
        If IO.File.Exists(FolderTemp & "\" & NameFihUpdtSave) Then
            FileSystem.Kill(FolderTemp & "\" & NameFihUpdtSave)
        End If

        Try
            My.Computer.Network.DownloadFile(AdressFihUpdt, FolderTemp & "\" & NameFihUpdtSave)

            Using sr As New System.IO.StreamReader(FolderTemp & "\" & NameFihUpdtSave, System.Text.Encoding.Default)

                VerifUpdateWeb = sr.ReadToEnd()
            End Using

            Dim VerifUpdate As String = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\" & NameSoft, "VerifUpdate", Nothing)
            If (VerifUpdateWeb <> VerifUpdate) Then
                AnnonceUpdate()
            Else
                MsgBox("Aucune mise à jour disponible", MsgBoxStyle.Information, Nothing)
            End If
        Catch ex As Exception
            IO.File.Create(FolderTemp & "\" & NameFihUpdtSave).Close()
        End Try
    End Sub

    Private Sub AnnonceUpdate()
        If MessageBox.Show("Une mise à jour pour " & NameSoft & " est diponible voulez-vous la télécharger ?",
                           "Confirmation",
                           MessageBoxButtons.YesNo,
                           MessageBoxIcon.Question) = DialogResult.Yes Then
            Try
                ' Process.Start opens the page with the system's default handler. The End
                ' statement that follows then terminates the whole program at once.
                System.Diagnostics.Process.Start(SiteUpdt)
                End
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Errors reported by the watcher are ignored, so the panels show nothing for them.
    ''' </summary>
    Public Sub OnError(ByVal source As Object, ByVal e As ErrorEventArgs)
        'Do nothing
    End Sub
End Class
