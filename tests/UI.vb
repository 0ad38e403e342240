Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program once as Sub Main does, on a thread of its own that runs the message loop,
''' and runs each test's steps on that thread. Dialogs that open meanwhile are answered from a
''' timer, since they are modal.
''' </summary>
Module UI
    Dim loopThread As Thread
    ' What the choice panel and the bottom bar showed once the program had started.
    Public modeAtStart As proMode, panelAtStart As Boolean, barAtStart As String

    Sub run(ByVal steps As Action)
        If loopThread Is Nothing Then
            Dim ready As New ManualResetEvent(False)
            loopThread = New Thread(Sub()
                                        Randomize()
                                        loadMainForm()
                                        modeAtStart = getProMode()
                                        panelAtStart = selectLanguagePanel.Visible
                                        barAtStart = barText()
                                        ready.Set()
                                        Application.Run()
                                    End Sub)
            loopThread.IsBackground = True
            loopThread.SetApartmentState(ApartmentState.STA)
            loopThread.Start()
            ready.WaitOne()
            readWeb_T.Join()
        End If
        myMainForm.Invoke(steps)
    End Sub

    ''' <summary>
    ''' Runs steps and answers each dialog with the next reply: a button's text, or "=" and the text
    ''' to type into an InputBox before OK. Returns the text that each dialog showed.
    ''' </summary>
    Function answering(ByVal steps As Action, ByVal ParamArray replies() As String) As List(Of String)
        Dim shown As New List(Of String)
        run(Sub()
                Dim done As New List(Of Form)
                Dim tm As New Windows.Forms.Timer With {.Interval = 50}
                AddHandler tm.Tick, Sub()
                                        For Each f As Form In New ArrayList(Application.OpenForms)
                                            If f Is myMainForm Or done.Contains(f) Then Continue For
                                            done.Add(f)
                                            Dim box As TextBox = Nothing, buttons As New List(Of Button), text As String = ""
                                            For Each c As Control In f.Controls
                                                If TypeOf c Is TextBox Then box = c
                                                If TypeOf c Is Button Then buttons.Add(c)
                                                If TypeOf c Is Label Then text = c.Text
                                            Next
                                            Dim msg As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                            If msg IsNot Nothing Then text = msg.GetValue(f)
                                            shown.Add(text)
                                            Dim reply As String = "Cancel"
                                            If shown.Count <= replies.Length Then reply = replies(shown.Count - 1)
                                            If reply.StartsWith("=") Then
                                                box.Text = reply.Substring(1)
                                                reply = "OK"
                                            End If
                                            Dim b As Button = buttons.Find(Function(x) x.Text = reply)
                                            If b Is Nothing Then b = buttons(buttons.Count - 1)
                                            b.PerformClick()
                                        Next
                                    End Sub
                tm.Start()
                Try
                    steps()
                Finally
                    tm.Stop()
                End Try
            End Sub)
        Return shown
    End Function

    ''' <summary>
    ''' Raises a control's protected On... method, as the mouse would.
    ''' </summary>
    Sub raise(ByVal c As Control, ByVal method As String, ByVal e As EventArgs)
        c.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, New Object() {e})
    End Sub

    Sub click(ByVal c As Control)
        raise(c, "OnClick", EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Closes any open conversion as closeProBT does after its question, then clicks the options
    ''' given on the choice panel.
    ''' </summary>
    Sub choose(ByVal ParamArray options() As BLobj)
        closePro()
        selectLanguagePanel.Show()
        For Each o As BLobj In options
            click(o.Controls(0))
        Next
    End Sub

    Sub open(ByVal ParamArray options() As BLobj)
        choose(options)
        click(OKBT)
    End Sub

    Function barText() As String
        Return BottomBar.Controls(0).Text
    End Function
End Module
