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

    ''' <summary>Clicks a lit button, check box or menu item as the user does; the window's timer then runs.</summary>
    Sub Click(c As Object)
        If TypeOf c Is Control Then Assert.True(c.Enabled AndAlso c.Visible, c.Name & " is not lit")
        Invoke(c, "OnClick", EventArgs.Empty)
        Pump(550)
    End Sub

    ''' <summary>Open and Scan, as the user starts; with halt, Halt too unless the core is halted.</summary>
    Sub OpenAndScan(form As MainForm, Optional halt As Boolean = False)
        Click(form.ButtonOpen)
        Click(form.ButtonScan)
        If halt And form.ButtonHalt.Enabled Then Click(form.ButtonHalt)
    End Sub

    ''' <summary>Reads bytes from addr through the Read group, and gives the text it shows.</summary>
    Function Read(form As MainForm, addr As String, bytes As Integer) As String
        form.TextBoxAddr.Text = addr
        form.NumericUpDownBytes.Value = bytes
        Click(form.ButtonRead)
        Return form.TextBoxData.Text
    End Function

    ''' <summary>Stands for a file dialog: its FileName set and its FileOk raised, as an OK click does.</summary>
    Sub ChooseFile(dialog As FileDialog, fileName As String)
        dialog.FileName = fileName
        Invoke(dialog, "OnFileOk", New ComponentModel.CancelEventArgs())
        Pump(700)
    End Sub

    ''' <summary>A new .bin file of n bytes, each the low byte of seed plus its index.</summary>
    Function BinFile(n As Integer, seed As Integer) As String
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".bin")
        Dim b(n - 1) As Byte
        For i As Integer = 0 To n - 1
            b(i) = CByte((seed + i) And &HFF)
        Next
        IO.File.WriteAllBytes(file, b)
        Return file
    End Function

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
