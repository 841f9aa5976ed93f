''' <summary>
''' Sets the form's wait cursor on creation and restores the default cursor on Dispose.
''' </summary>
Friend Class WaitCursor
    Implements IDisposable
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' The cursor is restored only once; later Dispose calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
            End If
            _frm.Cursor = Cursors.Default
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
    Private _frm As Form
    Public Sub New(ByVal frm As Form)
        _frm = frm
        _frm.Cursor = Cursors.WaitCursor
    End Sub


End Class
