Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs desktop code while a timer watches the open forms: each message box that opens is read
''' and answered in turn (OK when no answer is left).
''' </summary>
Public Module MessageBoxes

    Private ReadOnly TextField As FieldInfo = GetType(MessageBox).GetNestedType("MessageBoxForm", BindingFlags.NonPublic) _
        .GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)

    Public Function Answering(ByVal action As Action, ByVal ParamArray answers As DialogResult()) As List(Of String)
        Dim texts As New List(Of String)
        Dim seen As New HashSet(Of Form)
        Dim queue As New Queue(Of DialogResult)(answers)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In New ArrayList(Application.OpenForms)
                    If f.GetType().DeclaringType Is GetType(MessageBox) AndAlso seen.Add(f) Then
                        texts.Add(CStr(TextField.GetValue(f)))
                        f.DialogResult = If(queue.Count > 0, queue.Dequeue(), DialogResult.OK)
                    End If
                Next
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
        End Try
        Return texts
    End Function

End Module
