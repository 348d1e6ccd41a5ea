Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a test on a thread of its own, as the program runs its window: the default MainForm of
''' My.Forms, shown, with the stand-in of the adapter library loaded. The program's message boxes
''' are recorded in Messages and answered by the button texts queued in Answers (OK when none is).
''' </summary>
Friend Module Gui
    Friend ReadOnly Messages As New List(Of String)
    Friend ReadOnly Answers As New Queue(Of String)

    Sub OnUiThread(body As Action)
        Dim failure As Exception = Nothing
        Messages.Clear()
        Dim t As New Thread(Sub()
                                Dim answerer As New Windows.Forms.Timer With {.Interval = 50}
                                AddHandler answerer.Tick, AddressOf Answer
                                answerer.Start()
                                Try
                                    body()
                                Catch ex As Exception
                                    failure = ex
                                End Try
                                answerer.Dispose()
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        t.Join()
        Answers.Clear()
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    Sub WithMainForm(body As Action(Of MainForm))
        OnUiThread(Sub()
                       Dim form As MainForm = Global.FtcJtagRootNs01.My.MyProject.Forms.MainForm
                       Try
                           form.Show()
                           Pump(300)
                           body(form)
                       Finally
                           form.Close()
                           form.Dispose()
                       End Try
                   End Sub)
    End Sub

    ''' <summary>Lets the window's events and timer run for about ms milliseconds.</summary>
    Sub Pump(ms As Integer)
        Dim until As Date = Now.AddMilliseconds(ms)
        Do
            Application.DoEvents()
            Thread.Sleep(10)
        Loop While Now < until
    End Sub

    ''' <summary>Clicks a button or check box as the user does, and lets the window catch up.</summary>
    Sub Click(c As ButtonBase)
        Assert.True(c.Enabled AndAlso c.Visible, c.Name & " is not lit")
        CallByName(c, "OnClick", CallType.Method, EventArgs.Empty)
        Pump(50)
    End Sub

    ''' <summary>Stands for a file dialog: its FileName set and its FileOk raised, as an OK click does.</summary>
    Sub ChooseFile(dialog As FileDialog, fileName As String, form As MainForm)
        dialog.FileName = fileName
        Invoke(dialog, "OnFileOk", New ComponentModel.CancelEventArgs())
        Pump(700)
    End Sub

    Sub Invoke(target As Object, method As String, ParamArray args() As Object)
        target.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms
            Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
            If text IsNot Nothing Then
                Messages.Add(CStr(text.GetValue(f)))
                Dim wanted As String = If(Answers.Count > 0, Answers.Dequeue(), "OK")
                For Each b As Button In CType(f.GetType().GetField("buttons", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), Button())
                    If b IsNot Nothing AndAlso b.Text = wanted Then
                        b.PerformClick()
                        Exit Sub
                    End If
                Next
            End If
        Next
    End Sub
End Module
