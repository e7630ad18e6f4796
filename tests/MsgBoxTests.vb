Imports System.Threading

Public Class MsgBoxTests

    ''' <summary>
    ''' Shows a box through show and hands it to onTick every 100 ms while it is visible; after
    ''' 10 s the box is closed, so that no test can hang.
    ''' </summary>
    Private Shared Function WithBox(show As Func(Of DialogResult), onTick As Action(Of Form)) As DialogResult
        ' Ticks are counted from the start, including those before the box appears, so the cap of
        ' 100 ticks bounds the whole wait at about 10 s.
        Dim ticks As Integer = 0
        ' A Windows Forms timer ticks through the message loop, which the modal box keeps pumping,
        ' so the handler runs while show() is blocked.
        Using t As New System.Windows.Forms.Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   ticks += 1
                                   Dim box = Application.OpenForms.OfType(Of Form)().FirstOrDefault(Function(f) f.Name = "frmMsgBox")
                                   If box Is Nothing OrElse Not box.Visible Then Return
                                   If ticks > 100 Then box.Close() Else onTick(box)
                               End Sub
            t.Start()
            ' show() returns only after the box closes; the timer is disposed afterwards.
            Return show()
        End Using
    End Function

    Private Shared Function Find(box As Form, name As String) As Control
        ' Searches nested controls too; if no control has the name, indexing the empty array
        ' throws and the test fails.
        Return box.Controls.Find(name, True)(0)
    End Function

    Private Shared Sub Click(box As Form, name As String)
        CType(Find(box, name), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' Moves the pointer or presses a key as a user would, through the X server.
    ''' </summary>
    Private Shared Sub Xdotool(args As String)
        ' This needs xdotool and a running X server; waiting for the exit makes sure the event has
        ' been sent before the tick goes on.
        Process.Start("xdotool", args).WaitForExit()
    End Sub

    Private Shared Function VisibleButtons(box As Form) As Control()
        ' Keeps the fixed order btnFirst, btnSecond, btnThird and drops hidden buttons, so a
        ' two-button set yields two entries.
        Return (From n In {"btnFirst", "btnSecond", "btnThird"} Select b = Find(box, n) Where b.Visible).ToArray()
    End Function

    Private Shared Function Captions(box As Form) As String
        Return String.Join("|", From b In VisibleButtons(box) Select b.Text)
    End Function

    ''' <summary>
    ''' Each row gives the button clicked and the answer expected, e.g. the third button of
    ''' AbortRetryIgnore answers Ignore and the first of RetryCancel answers Retry.
    ''' </summary>
    <Theory>
    <InlineData(MessageBoxButtons.OK, "btnFirst", "Ok", DialogResult.OK)>
    <InlineData(MessageBoxButtons.OKCancel, "btnSecond", "Ok|Annulla", DialogResult.Cancel)>
    <InlineData(MessageBoxButtons.YesNo, "btnSecond", "Si|No", DialogResult.No)>
    <InlineData(MessageBoxButtons.YesNoCancel, "btnThird", "Si|No|Annulla", DialogResult.Cancel)>
    <InlineData(MessageBoxButtons.RetryCancel, "btnFirst", "Riprova|Annulla", DialogResult.Retry)>
    <InlineData(MessageBoxButtons.AbortRetryIgnore, "btnThird", "Interrompi|Riprova|Ignora", DialogResult.Ignore)>
    Public Sub EachButtonSetShowsItsCaptionsAndAnswersTheButtonClicked(buttons As MessageBoxButtons, clicked As String, expected As String, answer As DialogResult)
        Dim seen As String = Nothing
        Dim result = WithBox(Function() MsgBox.Show("Procedo?", "Prova", buttons),
                             Sub(box)
                                 seen = Captions(box)
                                 Click(box, clicked)
                             End Sub)
        Assert.Equal(expected, seen)
        Assert.Equal(answer, result)
    End Sub

    ''' <summary>
    ''' The last row gives one caption for two buttons, and the box keeps its default Si|No.
    ''' </summary>
    <Theory>
    <InlineData(MessageBoxButtons.YesNo, "Certo, senz'altro|Mai", "Certo, senz'altro|Mai")>
    <InlineData(MessageBoxButtons.YesNoCancel, "Certo|Mai|Forse, vediamo domani", "Certo|Mai|Forse, vediamo domani")>
    <InlineData(MessageBoxButtons.YesNo, "Certo", "Si|No")>
    Public Sub CustomCaptionsNameTheButtonsAndWidenThem(buttons As MessageBoxButtons, nomeTasti As String, expected As String)
        Dim seen As String = Nothing
        Dim narrow As New List(Of String)
        WithBox(Function() MsgBox.Show("Procedo?", "Prova", buttons, MsgBox.Icon.None, nomeTasti),
                Sub(box)
                    seen = Captions(box)
                    For Each b In VisibleButtons(box)
                        ' A button narrower than 80 pixels, or narrower than its measured text, is
                        ' recorded as too narrow.
                        If b.Width < Math.Max(80, TextRenderer.MeasureText(b.Text, b.Font).Width) Then narrow.Add(b.Text)
                    Next
                    Click(box, "btnFirst")
                End Sub)
        Assert.Equal(expected, seen)
        Assert.Empty(narrow)
    End Sub

    <Fact>
    Public Sub TheBoxClosesByItselfWithTheFirstAnswerCountingDown()
        Dim seen As New HashSet(Of String)
        ' An empty caption string and a 2000 ms timeout: the captions count down the seconds left,
        ' and the box closes with the first answer, OK.
        Dim result = WithBox(Function() MsgBox.Show("Chiudo da solo", "Prova", MessageBoxButtons.OKCancel, MsgBox.Icon.None, "", 2000),
                             Sub(box) seen.Add(Captions(box)))
        Assert.Equal(DialogResult.OK, result)
        Assert.Contains("Ok (2)|Annulla (2)", seen)
        Assert.Contains("Ok (1)|Annulla (1)", seen)
    End Sub

    ''' <summary>
    ''' Question and Teschio show an 80-pixel icon and push the content to 100; with no icon the
    ''' icon control is 32 pixels and the content starts at 50.
    ''' </summary>
    <Theory>
    <InlineData(MsgBox.Icon.Question, 80, 100)>
    <InlineData(MsgBox.Icon.Teschio, 80, 100)>
    <InlineData(MsgBox.Icon.None, 32, 50)>
    Public Sub AnIconShowsAndMovesTheMessageRight(icon As MsgBox.Icon, iconSize As Integer, contentLeft As Integer)
        Dim size As Size, left As Integer
        WithBox(Function() MsgBox.Show("Icona", "Prova", MessageBoxButtons.OK, icon),
                Sub(box)
                    size = Find(box, "mIcon").Size
                    left = Find(box, "pnlContent").Left
                    Click(box, "btnFirst")
                End Sub)
        Assert.Equal(New Size(iconSize, iconSize), size)
        Assert.Equal(contentLeft, left)
    End Sub

    <Theory>
    <InlineData(MessageBoxButtons.OK, DialogResult.OK)>
    <InlineData(MessageBoxButtons.YesNo, DialogResult.No)>
    Public Sub EscapeClosesOnlyABoxWithOnlyOk(buttons As MessageBoxButtons, answer As DialogResult)
        Dim ticks As Integer = 0
        Dim result = WithBox(Function() MsgBox.Show("Esc", "Prova", buttons),
                             Sub(box)
                                 ticks += 1
                                 ' With OK, Escape ends the box before tick 5; with YesNo the box
                                 ' is still open at tick 5, and btnSecond answers No.
                                 If ticks = 1 Then Xdotool("key Escape")
                                 If ticks = 5 Then Click(box, "btnSecond")
                             End Sub)
        Assert.Equal(answer, result)
    End Sub

    <Theory>
    <InlineData(MessageBoxDefaultButton.Button1, "btnFirst")>
    <InlineData(MessageBoxDefaultButton.Button2, "btnSecond")>
    <InlineData(MessageBoxDefaultButton.Button3, "btnThird")>
    Public Sub TheDefaultButtonHasTheFocus(defaultButton As MessageBoxDefaultButton, expected As String)
        Dim focused As String = Nothing
        WithBox(Function() MsgBox.Show("Fuoco", "Prova", MessageBoxButtons.YesNoCancel, MsgBox.Icon.None, defaultButton),
                Sub(box)
                    ' The focused control is read before any click moves the focus.
                    focused = box.ActiveControl?.Name
                    Click(box, "btnFirst")
                End Sub)
        Assert.Equal(expected, focused)
    End Sub

    <Fact>
    Public Sub AWorkerThreadGetsTheAnswerFromTheBoxOnTheFormsThread()
        ' The main form lives on this thread; the assertions check that the box asked for from the
        ' worker is created on this thread too.
        Using main As New Form
            main.Show()
            Dim answer As DialogResult
            Dim boxOnMain As Boolean
            Dim worker As New Thread(Sub() answer = MsgBox.Show("Dal thread", "Prova", MessageBoxButtons.YesNo))
            WithBox(Function()
                        worker.Start()
                        ' The box runs on this thread, so it must keep pumping messages while the
                        ' worker waits for the answer, or neither the box nor the timer could run.
                        While worker.IsAlive
                            Application.DoEvents()
                            Thread.Sleep(10)
                        End While
                        Return answer
                    End Function,
                    Sub(box)
                        boxOnMain = Not box.InvokeRequired
                        Click(box, "btnSecond")
                    End Sub)
            Assert.True(boxOnMain)
            Assert.Equal(DialogResult.No, answer)
        End Using
    End Sub

    ''' <summary>
    ''' An explicit width of 520 is kept; a width of 0 with a long message gives a 600-pixel box.
    ''' </summary>
    <Theory>
    <InlineData("Breve", 520, 520)>
    <InlineData("Un messaggio lungo più di cinquanta caratteri, che allarga il box", 0, 600)>
    Public Sub TheWidthArgumentOrALongMessageSetsTheWidth(text As String, width As Integer, expected As Integer)
        Dim seen As Integer
        WithBox(Function() MsgBox.Show(text, "Prova", MessageBoxButtons.OK, MsgBox.Icon.None, MessageBoxDefaultButton.Button1, width),
                Sub(box)
                    seen = box.Width
                    Click(box, "btnFirst")
                End Sub)
        Assert.Equal(expected, seen)
    End Sub

    <Fact>
    Public Sub TheButtonsPaintInTheirFillAndDarkerUnderThePointer()
        Dim plain, hover As Color
        Dim ticks As Integer = 0
        ' Moves the pointer to the corner of the screen so that the button starts without hover.
        Xdotool("mousemove 0 0")
        WithBox(Function() MsgBox.Show("Colori", "Prova", MessageBoxButtons.OK, MsgBox.Icon.None),
                Sub(box)
                    ticks += 1
                    Dim b = Find(box, "btnFirst")
                    Using bmp As New Bitmap(b.Width, b.Height)
                        b.DrawToBitmap(bmp, New Rectangle(Point.Empty, b.Size))
                        If ticks = 1 Then
                            plain = bmp.GetPixel(4, 4)
                            Dim p = b.PointToScreen(New Point(b.Width \ 2, b.Height \ 2))
                            ' Moves the pointer to the button's centre; the pixel is read again
                            ' four ticks later, after the hover repaint.
                            Xdotool("mousemove " & p.X & " " & p.Y)
                        ElseIf ticks = 5 Then
                            hover = bmp.GetPixel(4, 4)
                            Click(box, "btnFirst")
                        End If
                    End Using
                End Sub)
        ' The hover colour is 20 below the plain fill in each channel, e.g. 207 becomes 187.
        Assert.Equal(Color.FromArgb(207, 216, 220).ToArgb(), plain.ToArgb())
        Assert.Equal(Color.FromArgb(187, 196, 200).ToArgb(), hover.ToArgb())
    End Sub

End Class
