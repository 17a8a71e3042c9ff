''' <summary>
''' Runs the forms under test as the program shows them, answering their modal dialogs.
''' </summary>
Friend Module FormRunner

    Friend ReadOnly Replies As New Queue(Of Action(Of Form))

    ''' <summary>
    ''' Mono's file dialog makes picture thumbnails on a thread that holds a lock while it waits for
    ''' the dialog's thread; closing the dialog takes that lock. This is the lock, or Nothing.
    ''' </summary>
    Private Function ThumbnailLock(ByVal o As Form) As Object
        Const Hidden As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        For Each c As Control In o.Controls
            If c.GetType().Name = "MWFFileView" Then
                Dim creator As Object = c.GetType().GetField("thumbCreator", Hidden).GetValue(c)
                If creator IsNot Nothing Then Return creator.GetType().GetField("lockobject", Hidden).GetValue(creator)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Shows a new form of type T on its own STA thread, runs body on it and closes it. Every
    ''' dialog that opens meanwhile gets the next reply, or is closed (the welcome box in Load).
    ''' A file dialog is answered once no thumbnail waits on its thread. A test whose forms are
    ''' still open after two minutes fails, and its dialogs are closed.
    ''' </summary>
    Friend Sub WithForm(Of T As {Form, New})(ByVal body As Action(Of T))
        Replies.Clear()
        Dim err As Exception = Nothing
        Dim late As Boolean = False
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
                            If late AndAlso o IsNot f AndAlso Not o.InvokeRequired Then o.Close()
                            If o IsNot f AndAlso Not o.InvokeRequired AndAlso o.Visible AndAlso Not answered.Contains(o) Then
                                Dim thumbs As Object = ThumbnailLock(o)
                                If thumbs IsNot Nothing AndAlso Not Threading.Monitor.TryEnter(thumbs) Then Exit For
                                Try
                                    answered.Add(o)
                                    If Replies.Count > 0 Then Replies.Dequeue()(o) Else o.Close()
                                Finally
                                    If thumbs IsNot Nothing Then Threading.Monitor.Exit(thumbs)
                                End Try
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
        th.IsBackground = True
        th.Start()
        If Not th.Join(TimeSpan.FromMinutes(2)) Then
            late = True
            th.Join(TimeSpan.FromSeconds(10))
            Throw New TimeoutException(GetType(T).Name & " or a dialog it opened did not close")
        End If
        If err IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(err).Throw()
    End Sub

End Module
