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
    ''' Clicks "Unpack files" on a shown Form1 (a second click cancels the run), answers the
    ''' dialogs that end the run with Cancel, and hands back how the run ended.
    ''' </summary>
    Private Function RunWithButton(ByVal form As Form1, ByVal cancel As Boolean) As RunWorkerCompletedEventArgs
        Dim ended As RunWorkerCompletedEventArgs = Nothing
        AddHandler form.bgUnpackMassive.RunWorkerCompleted, Sub(s, e) ended = e
        Dim closer As New Timer With {.Interval = 50}
        AddHandler closer.Tick, Sub()
                                    For Each other As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot form).ToList()
                                        other.Close()
                                    Next
                                End Sub
        closer.Start()
        form.TextBox1.Text = _source
        form.TextBox2.Text = _target
        form.btnUnzip.PerformClick()
        If cancel Then form.btnUnzip.PerformClick()
        Do While ended Is Nothing
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        closer.Stop()
        Return ended
    End Function

    <Fact>
    Public Sub UnpackExtractsEveryArchiveAndMirrorsTheSubfolders()
        Dim form As New Form1()
        form.Show()
        Dim progress As New List(Of String)
        AddHandler form.bgUnpackMassive.ProgressChanged, Sub(s, e) progress.Add(e.ProgressPercentage & " " & e.UserState)

        Dim ended As RunWorkerCompletedEventArgs = RunWithButton(form, False)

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
    Public Sub ClickingAgainCancelsTheRun()
        Dim form As New Form1()
        form.Show()
        Assert.True(RunWithButton(form, True).Cancelled)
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
