''' <summary>
''' Runs every test body on one UI thread, as the program does, answers the message boxes the
''' program raises and keeps their texts.
''' </summary>
Public Module UI
    Public Texts As New List(Of String)
    Public Answer As DialogResult = DialogResult.OK
    ''' <summary>Called with each other dialog the program shows modally, to fill it in or close it.</summary>
    Public OnDialog As Action(Of Form)
    Private ReadOnly Work As New Concurrent.BlockingCollection(Of System.Action)
    Private Worker As Threading.Thread

    Public Sub Run(ByVal body As System.Action)
        If Worker Is Nothing Then
            Worker = New Threading.Thread(Sub()
                                              Dim t As New Timer With {.Interval = 100}
                                              AddHandler t.Tick, AddressOf AnswerDialogs
                                              t.Start()
                                              For Each a In Work.GetConsumingEnumerable()
                                                  a()
                                              Next
                                          End Sub)
            Worker.SetApartmentState(Threading.ApartmentState.STA)
            Worker.IsBackground = True
            Worker.Start()
        End If
        Dim failure As Exception = Nothing
        Dim done As New Threading.ManualResetEventSlim
        Work.Add(Sub()
                     Try
                         Texts.Clear()
                         Answer = DialogResult.OK
                         OnDialog = Nothing
                         If fr.IsDisposed Then fr = New Form     ' a page an earlier test closed is not the open one
                         body()
                     Catch ex As Exception
                         failure = ex
                     End Try
                     done.Set()
                 End Sub)
        done.Wait()
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>The main window as the program starts it, with its link timer stopped.</summary>
    Public Function Main() As FrmMain
        Dim window = Global.HAT500.My.MyProject.Forms.FrmMain
        If Not window.Visible Then window.Show()
        window.TmrMain.Stop()
        Return window
    End Function

    ''' <summary>Pumps the message loop for the given time, so the program's timers run.</summary>
    Public Sub Pump(ByVal ms As Integer)
        Dim until = Now.AddMilliseconds(ms)
        Do While Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
    End Sub

    Private Sub AnswerDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each box As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If box.GetType().Name = "MessageBoxForm" AndAlso box.Visible Then
                Texts.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
                box.DialogResult = Answer
            ElseIf box.Modal AndAlso box.Visible AndAlso OnDialog IsNot Nothing Then
                OnDialog(box)
            End If
        Next
    End Sub
End Module
