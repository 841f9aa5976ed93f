' Extracts every .zip and .rar archive found under a source folder tree, using a BackgroundWorker
' subclass so the form stays responsive. The form gives MassiveUncompress the chosen folders and
' two unpacker components, then starts it with the worker itself as the argument. One button both
' starts and cancels a run. The overridden OnDoWork scans the tree and extracts each archive, then
' raises DoWork, whose handler rescans and walks the folders again to mirror subfolders under the
' target and report zip progress. When the run ends, the user may delete the archives under the
' source.
Imports System.IO
Imports ComprUtils
Imports System.Threading

Public Class Form1

    ''' <summary>
    ''' Exists only while a run is busy, and adjustInterface creates and disposes it. So at most one
    ''' wait cursor is set on the form at a time.
    ''' </summary>
    Private _wc As WaitCursor


    ''' <summary>
    ''' Saves both folder boxes, so the next Load restores them, even if they were edited and never
    ''' used for a run.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        My.Settings.DirSource = TextBox1.Text
        My.Settings.DirTarget = TextBox2.Text
        My.Settings.Save()
    End Sub


    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' upload the values from the settings file
        TextBox1.Text = My.Settings.DirSource
        TextBox2.Text = My.Settings.DirTarget


        ' When True, the folder walk pauses 50 ms for each zip file, and delete scans without
        ' removing anything.
        bgUnpackMassive.TestMode = False

        ' Both unpackers are form components, and their ProgressChanged events drive the second
        ' progress bar through the handler below.
        bgUnpackMassive.Unzip = bgUnzipFile
        bgUnpackMassive.UnRar = bgUnrarFile

        ' Both bars show percentages, so a maximum of 100 matches the values reported to them.
        tsPB1.Maximum = 100
        tsPB2.Maximum = 100
        adjustInterface()
    End Sub


    Private Sub btn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn1.Click
        If fbd1.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Return
        End If
        TextBox1.Text = fbd1.SelectedPath

    End Sub

    Private Sub btn2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn2.Click
        If fbd1.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Return
        End If
        TextBox2.Text = fbd1.SelectedPath

    End Sub

    Private Sub btnUnzip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnzip.Click

        ' The same button starts the run and cancels it. After CancelAsync, IsBusy stays True
        ' until RunWorkerCompleted, which calls adjustInterface again. The folders are taken only
        ' when a run starts, so edits during a run do not reach it.
        If bgUnpackMassive.IsBusy Then
            bgUnpackMassive.CancelAsync()
        Else
            bgUnpackMassive.SourceDir = TextBox1.Text
            bgUnpackMassive.TargetDir = TextBox2.Text
            ' The worker passes itself as the argument, and bg_DoWork reads it back from
            ' e.Argument.
            bgUnpackMassive.RunWorkerAsync(bgUnpackMassive)
        End If
        adjustInterface()
    End Sub

    ''' <summary>
    ''' Brings the cursor, bar visibility, status text and button caption in line with IsBusy. It
    ''' runs after each button click and at the end of each completion path.
    ''' </summary>
    Private Sub adjustInterface()
        Dim busy As Boolean = bgUnpackMassive.IsBusy

        If busy Then

            If _wc Is Nothing Then
                _wc = New WaitCursor(Me)
            End If

        Else

            If Not _wc Is Nothing Then
                _wc.Dispose()
                _wc = Nothing
            End If
        End If
        tsPB1.Visible = busy
        tsPB2.Visible = busy

        If Not busy Then
            tsSB1.Text = ""
        End If

        ' IIf evaluates both arguments, so both resource strings are read before one is picked.
        btnUnzip.Text = IIf(Not busy, My.Resources.UnzipButton1_1, My.Resources.UnzipButton1_2)

    End Sub


    ''' <summary>
    ''' Runs only after OnDoWork has extracted every archive, because MyBase.OnDoWork raises this
    ''' event. It rescans the source and walks the tree for subfolders and progress, and calls no
    ''' unpacker itself.
    ''' </summary>
    Private Sub bg_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgUnpackMassive.DoWork
        Dim m As MassiveUncompress = e.Argument

        m.FindAllInDir()
        m.ExtractAll(e)
    End Sub

    Private Sub bgUnpackMassive_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgUnpackMassive.RunWorkerCompleted
        Dim deli As DialogDeleteItems
        ' A run that failed may have extracted nothing, so its archives are not offered for deletion.
        If e.Error IsNot Nothing Then
            MessageBox.Show(e.Error.Message, "Massive Unzip", MessageBoxButtons.OK, MessageBoxIcon.Error)
            adjustInterface()
            Return
        End If
        ' A cancelled run still goes on to the delete dialog, which lists every archive found,
        ' whether it was extracted or not.
        If e.Cancelled Then
            MessageBox.Show("Work was cancelled by user", "Massive Unzip", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

        deli = New DialogDeleteItems
        ' Shows the last scan's list. Deleting, however, rescans the source folder and does not
        ' use this list.
        deli.ListBox1.DataSource = bgUnpackMassive.PackList
        If deli.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If deli.CheckBox1.Checked Then
                bgUnpackMassive.DeleteAllInDir()
            End If
        End If
        deli.Dispose()

        adjustInterface()
    End Sub

    ''' <summary>
    ''' The BackgroundWorker raises this on the UI thread, so controls are set directly. UserState
    ''' is the archive path.
    ''' </summary>
    Private Sub bgUnpackMassive_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgUnpackMassive.ProgressChanged
        tsSB1.Text = e.UserState
        tsPB1.Value = e.ProgressPercentage
    End Sub


    ''' <summary>
    ''' ExtractPack runs on the worker thread, so unpacker events can arrive off the UI thread.
    ''' Invoke re-enters this same method through delProgCh on the UI thread and blocks the worker
    ''' until it returns.
    ''' </summary>
    Private Sub bgUnzipFile_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgUnzipFile.ProgressChanged, bgUnrarFile.ProgressChanged
        If Me.InvokeRequired Then
            Invoke(delProgCh, sender, e)
        Else
            tsSB1.Text = e.UserState
            tsPB2.Value = e.ProgressPercentage
        End If
    End Sub
    ''' <summary>
    ''' A delegate to the handler above, kept so Invoke can call it back on the UI thread.
    ''' </summary>
    Private delProgCh As System.ComponentModel.ProgressChangedEventHandler = New System.ComponentModel.ProgressChangedEventHandler(AddressOf bgUnzipFile_ProgressChanged)

End Class


#Region "zip classes"

Public Class MassiveUncompress
    Inherits System.ComponentModel.BackgroundWorker

    Private _sourceDir As String


    Public Property SourceDir() As String
        Get
            Return _sourceDir
        End Get
        Set(ByVal value As String)
            _sourceDir = value
        End Set
    End Property

    Private _targetDir As String

    Public Property TargetDir() As String
        Get
            Return _targetDir
        End Get
        Set(ByVal value As String)
            _targetDir = value
        End Set
    End Property

    Private _unzip As ComprUtils.UnZip
    Public Property Unzip() As ComprUtils.UnZip
        Get
            Return _unzip
        End Get
        Set(ByVal value As ComprUtils.UnZip)
            _unzip = value
        End Set
    End Property

    Private _unrar As ComprUtils.UnRar
    Public Property UnRar() As ComprUtils.UnRar
        Get
            Return _unrar
        End Get
        Set(ByVal value As ComprUtils.UnRar)
            _unrar = value
        End Set
    End Property
    ''' <summary>
    ''' Picks the unpacker by the end of the name, with Nothing for anything else. OnDoWork refills
    ''' PackList with .zip and .rar files just before its loop, so it gets one of the two unpackers.
    ''' </summary>
    Public Function GetUnPack(ByVal file As String) As ComprUtils.IUnpack
        If file.EndsWith("zip") Then
            Return _unzip
        End If
        If file.EndsWith("rar") Then
            Return _unrar
        End If
        Return Nothing
    End Function
    Private Sub fileunpacked_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)

    End Sub

    ''' <summary>
    ''' Rebuilds PackList, extracts each archive in turn, then raises DoWork for any handlers. A
    ''' cancel ends it before the next archive, and DoWork is not raised.
    ''' </summary>
    Protected Overrides Sub OnDoWork(ByVal e As System.ComponentModel.DoWorkEventArgs)
        FindAllInDir()
        ' With no archives found, the loop body never runs and no percentage is divided.
        For i As Integer = 0 To _packList.Count - 1
            ' Cancellation is checked before each archive, as the folder walk does per file.
            If Me.CancellationPending Then
                e.Cancel = True
                Return
            End If
            Dim file As String = _packList(i)
            Dim zp As ComprUtils.IUnpack = GetUnPack(file)
            ' Every archive extracts into the same target folder, whatever subfolder it came from.
            zp.TargetDir = TargetDir
            zp.PackFilename = file
            zp.ExtractPack()
            ' The share of archives done: with 3 archives the values are 33, 67 and 100.
            Dim prg As Integer = Convert.ToInt32((i + 1) * 100 / _packList.Count)
            ReportProgress(prg, file)
        Next i
        MyBase.OnDoWork(e)
    End Sub


    Private _testMode As Boolean
    Public Property TestMode() As Boolean
        Get
            Return _testMode
        End Get
        Set(ByVal value As Boolean)
            _testMode = value
        End Set
    End Property


    Dim _iUnzip As Integer ' named iunzip, used for progreessbar


    ''' <summary>
    ''' Needs PackList filled by FindAllInDir first, since its count is the base of the percentage.
    ''' The zip counter is reset here so each walk starts from zero.
    ''' </summary>
    Public Sub ExtractAll(ByVal e As ComponentModel.DoWorkEventArgs)

        Dim di1 As DirectoryInfo = New DirectoryInfo(_sourceDir)
        Dim di2 As DirectoryInfo = New DirectoryInfo(_targetDir)
        _iUnzip = 0
        extrAllRecursive(di1, di2, e)

    End Sub
    ''' <summary>
    ''' Walks depth first: a folder's files, then each subfolder, creating the matching folder under
    ''' d2 before descending. Cancellation is checked per file, so folders without files are walked
    ''' without a check.
    ''' </summary>
    Private Sub extrAllRecursive(ByVal d1 As DirectoryInfo, ByVal d2 As DirectoryInfo, ByVal e As ComponentModel.DoWorkEventArgs)

        For Each fi As FileInfo In d1.GetFiles
            If Me.CancellationPending Then
                e.Cancel = True
                Return
            End If

            If fi.Extension = ".zip" Then


                _iUnzip += 1
                Dim n As Integer
                ' The base also counts rar files. With 2 zips and 2 rars the values are 25 and 50
                ' and never reach 100.
                n = _iUnzip * 100 / PackList.Count

                ReportProgress(n, fi.FullName)
                If _testMode Then
                    System.Threading.Thread.Sleep(50)
                End If

            End If
        Next fi

        For Each subd1 As DirectoryInfo In d1.GetDirectories
            Dim subd2 As DirectoryInfo
            ' A target subfolder that already exists is reused.
            subd2 = d2.CreateSubdirectory(subd1.Name)
            extrAllRecursive(subd1, subd2, e)

        Next subd1

    End Sub


    ''' <summary>
    ''' Rescans the source tree and deletes every .zip and .rar file present now, not only those in
    ''' PackList. In test mode nothing is removed.
    ''' </summary>
    Public Sub DeleteAllInDir()
        Dim di1 As DirectoryInfo = New DirectoryInfo(_sourceDir)
        delAllRec(di1)
    End Sub
    Private Sub delAllRec(ByVal d1 As DirectoryInfo)
        Dim f As FileInfo
        For Each f In d1.GetFiles

            If f.Extension = ".zip" OrElse f.Extension = ".rar" Then
                If Not _testMode Then
                    f.Delete()
                End If

            End If
        Next f
        For Each subd1 As DirectoryInfo In d1.GetDirectories
            delAllRec(subd1)
        Next subd1
    End Sub

    ''' <summary>
    ''' Filled by FindAllInDir. The form reads it after completion, and both passes use its count as
    ''' the progress base.
    ''' </summary>
    Private _packList As New List(Of String)
    Public ReadOnly Property PackList() As List(Of String)
        Get
            Return _packList
        End Get
    End Property


    ''' <summary>
    ''' Clears the list before scanning, so each call replaces it. It runs twice per run: once in
    ''' OnDoWork and once in bg_DoWork.
    ''' </summary>
    Public Sub FindAllInDir()
        Dim di1 As DirectoryInfo = New DirectoryInfo(_sourceDir)
        _packList.Clear()
        findAllRec(di1)
    End Sub
    Private Sub findAllRec(ByVal d1 As DirectoryInfo)
        Dim f As FileInfo
        For Each f In d1.GetFiles
            If f.Extension = ".zip" OrElse f.Extension = ".rar" Then
                _packList.Add(f.FullName)
            End If
        Next f
        For Each subd1 As DirectoryInfo In d1.GetDirectories
            findAllRec(subd1)
        Next subd1
    End Sub

End Class

#End Region
