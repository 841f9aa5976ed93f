''' <summary>
''' Shown after a run: lists the archives found and asks whether to delete them. OK and Cancel
''' close it through their DialogResult.
''' </summary>
Public Class DialogDeleteItems

End Class
