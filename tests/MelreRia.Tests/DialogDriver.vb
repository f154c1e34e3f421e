''' <summary>
''' Answers the dialogs an export opens while it runs: the save dialog with FileName, and message boxes with OK,
''' keeping their captions.
''' </summary>
Friend Class DialogDriver
    Implements IDisposable

    ''' <summary>
    ''' A 100 ms timer of this kind ticks on the UI thread, so it answers dialogs that block inside
    ''' PerformClick.
    ''' </summary>
    Private ReadOnly m_timer As New Timer With {.Interval = 100}
    Public FileName As String
    Public ReadOnly Captions As New List(Of String)

    ''' <summary>
    ''' The timer starts here, so dialogs that open after construction are answered.
    ''' </summary>
    Public Sub New(ByVal fileName As String)
        Me.FileName = fileName
        AddHandler m_timer.Tick, AddressOf Answer
        m_timer.Start()
    End Sub

    Private Shared Function Children(Of T As Control)(ByVal parent As Control) As IEnumerable(Of T)
        ' Recurses depth first and yields each control's descendants before the control itself.
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) Children(Of T)(c).Concat(If(TypeOf c Is T, {CType(c, T)}, {})))
    End Function

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        ' The forms are copied with ToList, because closing a form changes Application.OpenForms
        ' during the loop.
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If form.GetType().Name = "DialogForm" Then
                ' The save dialog gets FileName in its first editable (DropDown) combo box, and
                ' then its Save button is clicked.
                Children(Of ComboBox)(form).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = FileName
                Children(Of Button)(form).First(Function(b) b.Text = "Save").PerformClick()
            ElseIf form.GetType().Name = "MessageBoxForm" Then
                ' The caption is kept before the box closes. Each message box adds one entry.
                Captions.Add(form.Text)
                form.Close()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Disposing the timer stops further ticks, so the driver stops answering dialogs.
        m_timer.Dispose()
    End Sub
End Class
