Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs desktop code while a timer watches the open forms: each message box that opens is read
''' and answered in turn (OK when no answer is left); any other new form is handed to onForm from
''' the message loop.
''' </summary>
Public Module MessageBoxes

    Private ReadOnly TextField As FieldInfo = GetType(MessageBox).GetNestedType("MessageBoxForm", BindingFlags.NonPublic) _
        .GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)

    Public Function Answering(ByVal action As Action, ByVal ParamArray answers As DialogResult()) As List(Of String)
        Return Answering(action, Nothing, answers)
    End Function

    Public Function Answering(ByVal action As Action, ByVal onForm As Action(Of Form), ByVal ParamArray answers As DialogResult()) As List(Of String)
        Dim texts As New List(Of String)
        Dim seen As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)())
        Dim queue As New Queue(Of DialogResult)(answers)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In New ArrayList(Application.OpenForms)
                    If Not seen.Add(f) Then Continue For
                    If f.GetType().DeclaringType Is GetType(MessageBox) Then
                        texts.Add(CStr(TextField.GetValue(f)))
                        f.DialogResult = If(queue.Count > 0, queue.Dequeue(), DialogResult.OK)
                    ElseIf onForm IsNot Nothing Then
                        f.BeginInvoke(onForm, f)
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
