Public Class OptionsForm

    ''' <summary>
    ''' The grid edits options in place, so the caller's object holds the edits whichever button
    ''' closes the dialog; the caller reads DialogResult afterwards.
    ''' </summary>
    Public Overloads Sub ShowDialog(ByVal options As Object)
        OptionsPropertyGrid.SelectedObject = options
        MyBase.ShowDialog()
    End Sub
End Class
