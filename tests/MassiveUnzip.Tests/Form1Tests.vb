Imports System.IO
Imports Xunit

Public Class Form1Tests

    <Fact>
    Public Sub ClosingSavesTheFoldersThatTheNextStartShows()
        ' The folders are never created, so the test checks only that the typed paths survive a
        ' restart.
        Dim source As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim target As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

        Dim first As New MassiveUnzip.Form1()
        first.Show()
        first.TextBox1.Text = source
        first.TextBox2.Text = target
        ' Closing the first form must save both paths before the second instance is made.
        first.Close()

        Dim second As New MassiveUnzip.Form1()
        second.Show()
        ' A new instance is shown before checking, so the texts it reads come from that save.
        Assert.Equal(source, second.TextBox1.Text)
        Assert.Equal(target, second.TextBox2.Text)
        second.Close()
    End Sub

End Class
