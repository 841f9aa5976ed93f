Imports System.ComponentModel
Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports MassiveUnzip
Imports Xunit

Public Class UnpackRunTests

    Private ReadOnly _source As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly _target As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    ''' <summary>A source folder with a .zip at its top and a .rar in a subfolder.</summary>
    Public Sub New()
        Dim data As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")
        Directory.CreateDirectory(Path.Combine(_source, "sub"))
        Directory.CreateDirectory(_target)
        File.Copy(Path.Combine(data, "pack.zip"), Path.Combine(_source, "pack.zip"))
        File.Copy(Path.Combine(data, "pack.rar"), Path.Combine(_source, "sub", "pack.rar"))
    End Sub

    ''' <summary>
    ''' Clicks "Unpack files" on a shown Form1 (with cancelFrom, types that source folder and clicks
    ''' again to cancel the run), answers the dialogs that end the run, a tick after each is up, with
    ''' Cancel (or, with confirmDelete, ticks the delete box and answers OK), and hands back how the
    ''' run ended.
    ''' </summary>
    Private Function RunWithButton(ByVal form As Form1, ByVal cancelFrom As String, Optional ByVal confirmDelete As Boolean = False) As RunWorkerCompletedEventArgs
        Dim ended As RunWorkerCompletedEventArgs = Nothing
        AddHandler form.bgUnpackMassive.RunWorkerCompleted, Sub(s, e) ended = e
        Dim closer As New Timer With {.Interval = 50}
        Dim seen As New List(Of Form)
        AddHandler closer.Tick, Sub()
                                    For Each other As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot form).ToList()
                                        If Not seen.Contains(other) Then
                                            seen.Add(other) ' answered on the next tick, once it is fully up
                                        ElseIf confirmDelete AndAlso TypeOf other Is DialogDeleteItems Then
                                            CType(other, DialogDeleteItems).CheckBox1.Checked = True
                                            other.DialogResult = DialogResult.OK
                                        Else
                                            other.Close()
                                        End If
                                    Next
                                End Sub
        closer.Start()
        form.TextBox1.Text = _source
        form.TextBox2.Text = _target
        Application.DoEvents()
        Dim previous As Threading.SynchronizationContext = Threading.SynchronizationContext.Current
        Threading.SynchronizationContext.SetSynchronizationContext(New FormContext(form))
        form.btnUnzip.PerformClick()
        If cancelFrom IsNot Nothing Then
            form.TextBox1.Text = cancelFrom
            form.btnUnzip.PerformClick()
        End If
        Do While ended Is Nothing
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        closer.Stop()
        Threading.SynchronizationContext.SetSynchronizationContext(previous)
        Return ended
    End Function

    ''' <summary>
    ''' Mono's WinForms context posts the workers' events to the thread that first used WinForms,
    ''' which need not be this test's; this hands them to the form's own thread, as in the program.
    ''' </summary>
    Private Class FormContext
        Inherits Threading.SynchronizationContext
        Private ReadOnly _form As Form
        Public Sub New(ByVal form As Form)
            _form = form
        End Sub
        Public Overrides Sub Post(ByVal d As Threading.SendOrPostCallback, ByVal state As Object)
            _form.BeginInvoke(d, New Object() {state})
        End Sub
    End Class

    <Fact>
    Public Sub UnpackExtractsEveryArchiveAndMirrorsTheSubfolders()
        Dim form As New Form1()
        form.Show()
        Dim progress As New List(Of String)
        AddHandler form.bgUnpackMassive.ProgressChanged, Sub(s, e) progress.Add(e.ProgressPercentage & " " & e.UserState)

        Dim ended As RunWorkerCompletedEventArgs = RunWithButton(form, Nothing)

        Assert.False(ended.Cancelled)
        Assert.Equal({Path.Combine(_source, "pack.zip"), Path.Combine(_source, "sub", "pack.rar")}, form.bgUnpackMassive.PackList.OrderBy(Function(p) p))
        For Each name As String In {"a.txt", "docs/b.txt", "c.txt", "docs/d.txt"}
            Assert.Equal("content of " & name, File.ReadAllText(Path.Combine(_target, name)))
        Next
        Assert.True(Directory.Exists(Path.Combine(_target, "sub")))
        Assert.Contains("100 " & Path.Combine(_source, "sub", "pack.rar"), progress)
        Assert.Equal("Unpack files", form.btnUnzip.Text)
        Assert.True(File.Exists(Path.Combine(_source, "pack.zip")), "the dialog was not confirmed, so nothing is deleted")
        form.Close()
    End Sub

    <Fact>
    Public Sub ClickingAgainCancelsTheRunBeforeTheNextArchiveAndKeepsItsFolders()
        ' The first archive's progress waits for the form, so the cancel lands before the .rar.
        Dim elsewhere As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(elsewhere)
        File.Copy(Path.Combine(_source, "pack.zip"), Path.Combine(elsewhere, "pack.zip"))
        Dim form As New Form1()
        form.Show()
        Assert.True(RunWithButton(form, elsewhere, True).Cancelled)
        Assert.False(File.Exists(Path.Combine(_target, "c.txt")), "the .rar after the cancel is not extracted")
        Assert.False(File.Exists(Path.Combine(_source, "pack.zip")), "the run's own archives are deleted")
        Assert.True(File.Exists(Path.Combine(elsewhere, "pack.zip")), "a folder typed during the run is not touched")
        form.Close()
    End Sub

    <Fact>
    Public Sub AFailedRunOffersNoDeletion()
        File.WriteAllText(Path.Combine(_source, "broken.zip"), "not a zip")
        Dim form As New Form1()
        form.Show()
        Assert.NotNull(RunWithButton(form, Nothing, True).Error)
        Assert.True(File.Exists(Path.Combine(_source, "pack.zip")))
        form.Close()
    End Sub

    <Fact>
    Public Sub DeleteAllInDirRemovesTheArchivesUnlessInTestMode()
        Dim massive As New MassiveUncompress With {.SourceDir = _source, .TestMode = True}
        massive.DeleteAllInDir()
        Assert.True(File.Exists(Path.Combine(_source, "sub", "pack.rar")))

        massive.TestMode = False
        massive.DeleteAllInDir()
        Assert.Empty(Directory.GetFiles(_source, "*", SearchOption.AllDirectories))
    End Sub

End Class
