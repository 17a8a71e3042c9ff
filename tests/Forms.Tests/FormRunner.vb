''' <summary>
''' Runs the forms under test as the program shows them, answering their modal dialogs.
''' </summary>
Friend Module FormRunner

    Friend ReadOnly Replies As New Queue(Of Action(Of Form))

    ''' <summary>
    ''' Shows a new form of type T on its own STA thread, runs body on it and closes it. Every
    ''' dialog that opens meanwhile gets the next reply, or is closed (the welcome box in Load).
    ''' </summary>
    Friend Sub WithForm(Of T As {Form, New})(ByVal body As Action(Of T))
        Replies.Clear()
        Dim err As Exception = Nothing
        Dim th As New Threading.Thread(
            Sub()
                Dim f As New T
                Dim answered As New List(Of Form)
                Dim answerer As New Timer With {.Interval = 100}
                AddHandler answerer.Tick,
                    Sub()
                        Dim open As New List(Of Form)
                        For Each o As Form In Application.OpenForms
                            open.Add(o)
                        Next
                        For Each o As Form In open
                            If o IsNot f AndAlso o.Visible AndAlso Not answered.Contains(o) Then
                                answered.Add(o)
                                If Replies.Count > 0 Then Replies.Dequeue()(o) Else o.Close()
                                Exit For
                            End If
                        Next
                    End Sub
                answerer.Start()
                Try
                    f.Show()
                    Application.DoEvents()
                    body(f)
                Catch ex As Exception
                    err = ex
                Finally
                    answerer.Dispose()
                    ' The Designer program ends the process when its window closes.
                    Dim ending As Reflection.MethodInfo = GetType(T).GetMethod("frmDesigner_Closed", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                    If TypeOf f Is Global.Designer.frmDesigner Then RemoveHandler f.Closed, CType([Delegate].CreateDelegate(GetType(EventHandler), f, ending), EventHandler)
                    f.Close()
                    f.Dispose()
                End Try
            End Sub)
        th.SetApartmentState(Threading.ApartmentState.STA)
        th.Start()
        th.Join()
        If err IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(err).Throw()
    End Sub

End Module
