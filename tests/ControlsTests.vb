Imports System.Threading

Public Class ControlsTests

    ''' <summary>
    ''' Shows the controls on a new form and pumps messages once, so handles and layout exist before
    ''' any assertion; disposing the returned form through Using also disposes the controls.
    ''' </summary>
    Private Shared Function Host(ParamArray controls As Control()) As Form
        Dim f As New Form
        f.Controls.AddRange(controls)
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' GetItemText gives the displayed text of each entry, so for key/value entries this is the
    ''' value and not the key.
    ''' </summary>
    Private Shared Function Shown(c As ExtCombo) As String()
        Return (From i As Object In c.Items Select c.GetItemText(i)).ToArray()
    End Function

    <Fact>
    Public Sub KeyValueEntriesShowTheValuesAndGiveTheKeys()
        Dim c As New ExtCombo
        Using Host(c)
            c.addItem("it", "Italiano")
            c.addItem("en", "English")
            Assert.Equal({"Italiano", "English"}, Shown(c))
            c.SelectedIndex = 1
            Assert.Equal("en", c.SelectedValue)
            ' After clear, adding one entry selects it, so SelectedValue is "de" without
            ' SelectedIndex being set.
            c.clear()
            Assert.Empty(Shown(c))
            c.addItem("de", "Deutsch")
            Assert.Equal({"Deutsch"}, Shown(c))
            Assert.Equal("de", c.SelectedValue)
        End Using
    End Sub

    ' Mono's CurrencyManager pulls a bound combo back to its first row when SelectedIndex becomes
    ' -1, so the clearing in the other styles can't be seen here.
    <Fact>
    Public Sub SettingSelectedValuePicksTheKeyIgnoringCaseAndEmptyPicksTheFirstEntry()
        Dim c As New ExtCombo With {.DropDownStyle = ComboBoxStyle.DropDownList}
        Using Host(c)
            c.addItem("it", "Italiano")
            c.addItem("en", "English")
            ' The key "en" is matched by "EN" regardless of case, which moves the selection to
            ' index 1; an empty value then moves it back to index 0.
            c.SelectedValue = "EN"
            Assert.Equal(1, c.SelectedIndex)
            c.SelectedValue = ""
            Assert.Equal(0, c.SelectedIndex)
        End Using
    End Sub

    <Fact>
    Public Sub WithoutAValueMemberAnEditableComboTakesTheValueAsText()
        Dim c As New ExtCombo
        Using Host(c)
            ' These are plain strings with no key, so the string "Nuovo", which matches no entry,
            ' becomes the text of the editable combo.
            c.Items.AddRange({"it", "en"})
            c.SelectedValue = "Nuovo"
            Assert.Equal("Nuovo", c.Text)
        End Using
    End Sub

    <Fact>
    Public Sub EventsEnabledSilencesAndRestoresTheChangeEvents()
        Dim c As New ExtCombo
        Dim raised As New List(Of String)
        AddHandler c.SelectedIndexChanged, Sub() raised.Add("index")
        AddHandler c.SelectedValueChanged, Sub() raised.Add("value")
        AddHandler c.TextChanged, Sub() raised.Add("text")
        Using Host(c)
            c.addItem("it", "Italiano")
            c.addItem("en", "English")
            c.EventsEnabled = False
            ' Clearing after the events are switched off means that only the SelectedIndex change
            ' below can add to the list.
            raised.Clear()
            c.SelectedIndex = 1
            Assert.Empty(raised)
            c.EventsEnabled = True
            c.SelectedIndex = 0
            Assert.Contains("index", raised)
            Assert.Contains("value", raised)
            Assert.Contains("text", raised)
        End Using
    End Sub

    ''' <summary>
    ''' Sums the three channels into 0..765; it is used only to rank pixels by their distance from
    ''' the background.
    ''' </summary>
    Private Shared Function Brightness(c As Color) As Integer
        Return CInt(c.R) + c.G + c.B
    End Function

    ''' <summary>
    ''' Each row gives enabled, selected, SelectionColor, then the expected background and text
    ''' colours; the first two rows differ by one step per channel, and the text flips from White to
    ''' Black, so they pin the point where the text colour switches.
    ''' </summary>
    <Theory>
    <InlineData(True, True, "#838383", "#838383", "White")>
    <InlineData(True, True, "#848484", "#848484", "Black")>
    <InlineData(True, False, "#848484", "Window", "Black")>
    <InlineData(False, True, "#848484", "#F0F0F0", "GrayText")>
    Public Sub ADropDownListPaintsItsEntriesInTheSelectionColours(enabled As Boolean, selected As Boolean, selection As String, back As String, text As String)
        Dim c As New ExtCombo With {.DropDownStyle = ComboBoxStyle.DropDownList, .SelectionColor = ColorTranslator.FromHtml(selection), .Enabled = enabled}
        Using f = Host(c), bmp As New Bitmap(120, 20), g = Graphics.FromImage(bmp)
            c.addItem("it", "Italiano")
            Assert.Equal(DrawMode.OwnerDrawFixed, c.DrawMode)
            ' The entry is drawn into a bitmap's Graphics instead of onto the screen, so its
            ' pixels can be read back.
            c.DrawItem(c, New DrawItemEventArgs(g, c.Font, New Rectangle(0, 0, 120, 20), 0, If(selected, DrawItemState.Selected, DrawItemState.None)))
            Dim backColor = ColorTranslator.FromHtml(back)
            ' The bottom-right pixel lies beyond the text of a short entry, so it shows the
            ' background.
            Assert.Equal(backColor.ToArgb(), bmp.GetPixel(119, 19).ToArgb())
            Dim pixels = From x In Enumerable.Range(0, 120) From y In Enumerable.Range(0, 20) Select bmp.GetPixel(x, y)
            ' The pixel farthest in brightness from the background is taken as the text colour,
            ' because anti-aliased edges fall between the two, e.g. pure white text on a #838383
            ' background.
            Dim farthest = pixels.OrderBy(Function(p) -Math.Abs(Brightness(p) - Brightness(backColor))).First()
            Assert.Equal(ColorTranslator.FromHtml(text).ToArgb(), farthest.ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub OpeningTheDropDownWidensItToTheLongestEntryOnly()
        ' At 60 pixels the box is narrower than its longer entry, so opening it has to widen the
        ' list.
        Dim c As New ExtCombo With {.Width = 60}
        Using Host(c)
            c.addItem("it", "Italiano")
            c.addItem("x", "Una voce molto più lunga della casella")
            c.DroppedDown = True
            c.DroppedDown = False
            Using g = c.CreateGraphics()
                ' The list is widened to the measured width of the longest entry plus 10 pixels.
                Assert.Equal(CInt(g.MeasureString("Una voce molto più lunga della casella", c.Font).Width + 10), c.DropDownWidth)
            End Using
            ' A list that is already wider than needed keeps its width when opened; opening only
            ' widens it.
            c.DropDownWidth = 900
            c.DroppedDown = True
            c.DroppedDown = False
            Assert.Equal(900, c.DropDownWidth)
        End Using
    End Sub

    ' Mono sends the wheel only to the focused control, so the wheel is handed in directly.
    Private Shared Function Wheel(c As ExtCombo) As Boolean
        ' A delta of -120 is one notch of the wheel turned towards the user, i.e. downward.
        Dim e As New HandledMouseEventArgs(MouseButtons.None, 0, 5, 5, -120)
        ' OnMouseWheel is protected; invoking its MethodInfo on the instance dispatches to the
        ' ExtCombo override.
        GetType(ComboBox).GetMethod("OnMouseWheel", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {e})
        Return e.Handled
    End Function

    <Fact>
    Public Sub TheWheelOverAnUnfocusedComboIsHandledAndLeavesTheSelection()
        Dim c As New ExtCombo With {.Location = New Point(10, 40)}
        Dim other As New TextBox
        Using Host(c, other)
            c.addItem("it", "Italiano")
            c.addItem("en", "English")
            c.addItem("de", "Deutsch")
            c.SelectedIndex = 1
            ' With the focus elsewhere the wheel is reported as handled and the selection stays at
            ' 1; once the combo has the focus, the wheel is left unhandled and moves the selection
            ' to 2.
            other.Focus()
            Assert.True(Wheel(c))
            Assert.Equal(1, c.SelectedIndex)
            c.Focus()
            Assert.False(Wheel(c))
            Assert.Equal(2, c.SelectedIndex)
        End Using
    End Sub

    ''' <summary>
    ''' Samples row 10 one pixel in from each end and at the exact middle.
    ''' </summary>
    Private Shared Function Strip(blend As ctlColorBlend) As Color()
        Using bmp As New Bitmap(blend.Width, blend.Height)
            blend.DrawToBitmap(bmp, New Rectangle(Point.Empty, blend.Size))
            Return {bmp.GetPixel(1, 10), bmp.GetPixel(blend.Width \ 2, 10), bmp.GetPixel(blend.Width - 2, 10)}
        End Using
    End Function

    ''' <summary>
    ''' Compares the left end, middle and right end of the strip, within the few steps that
    ''' the gradient moves in one pixel.
    ''' </summary>
    Private Shared Sub AssertStrip(expected As Color(), blend As ctlColorBlend)
        Dim seen = Strip(blend)
        For i = 0 To 2
            Dim e = expected(i), s = seen(i)
            ' A summed channel difference of up to 12 is allowed; from red to yellow the green
            ' channel rises by about 2.5 per pixel, so being a few pixels off still passes.
            Assert.True(Math.Abs(CInt(e.R) - s.R) + Math.Abs(CInt(e.G) - s.G) + Math.Abs(CInt(e.B) - s.B) <= 12, $"{i}: expected {e}, seen {s}")
        Next
    End Sub

    <Fact>
    Public Sub PointsPaintAGradientThatRePointAndResetChange()
        ' A width of 201 puts pixel 100, which is 201 \ 2, exactly halfway between the samples at
        ' 1 and 199.
        Dim blend As New ctlColorBlend With {.Size = New Size(201, 20)}
        blend.addPoint(0, Color.Red, False)
        blend.addPoint(0.5, Color.Yellow, True)
        blend.addPoint(1, Color.Blue, True)
        Using Host(blend)
            AssertStrip({Color.Red, Color.Yellow, Color.Blue}, blend)
            blend.rePoint(1, Color.Lime)
            ' The middle now reads Olive, the halfway mix of red (255,0,0) and lime (0,255,0), so
            ' the strip blends straight from red to lime.
            AssertStrip({Color.Red, Color.Olive, Color.Lime}, blend)
            ' An empty strip paints a default red blend, and keeps it on the next paints.
            blend.reset()
            AssertStrip({Color.Red, Color.Red, Color.Red}, blend)
            AssertStrip({Color.Red, Color.Red, Color.Red}, blend)
        End Using
    End Sub

    <Fact>
    Public Sub SettingTheModeRepaints()
        Dim blend As New ctlColorBlend With {.Size = New Size(201, 20)}
        Dim paints As Integer = 0
        AddHandler blend.Paint, Sub() paints += 1
        blend.addPoint(0, Color.Red, False)
        blend.addPoint(1, Color.Blue, False)
        Using Host(blend)
            ' Update flushes the pending first paint, so the count restarts from zero before the
            ' mode is set, and the second Update forces the repaint that the mode causes.
            blend.Update()
            paints = 0
            blend.cbMode = ColorBlendInterpolationMode.Linear
            blend.Update()
            Assert.Equal(1, paints)
        End Using
    End Sub

    <Fact>
    Public Sub UIThreadCodeRunsOnTheOwnersThread()
        Using f = Host()
            Dim owner = Thread.CurrentThread.ManagedThreadId
            Dim ran As New List(Of String)
            f.UIThread(Sub() ran.Add("UIThread"))
            f.UIThreadInvoke(Sub() ran.Add("UIThreadInvoke"))
            ' Both lists entries are present as soon as the calls return, so on the owner's thread
            ' each call runs its code before returning.
            Assert.Equal({"UIThread", "UIThreadInvoke"}, ran)
            Dim invokedOn, begunOn As Integer
            Dim waited As Boolean
            Dim worker As New Thread(Sub()
                                         f.UIThreadInvoke(Sub() invokedOn = Thread.CurrentThread.ManagedThreadId)
                                         ' invokedOn is already set when UIThreadInvoke returns,
                                         ' which shows that the call waits for the code to run.
                                         waited = invokedOn <> 0
                                         f.UIThread(Sub() begunOn = Thread.CurrentThread.ManagedThreadId)
                                     End Sub)
            worker.Start()
            Dim deadline = Date.Now.AddSeconds(10)
            ' This thread must keep pumping messages, since the worker's code is marshalled onto
            ' it; the loop also waits for begunOn, because UIThread may still be queued after the
            ' worker has ended, and it gives up after 10 s.
            While (worker.IsAlive OrElse begunOn = 0) AndAlso Date.Now < deadline
                Application.DoEvents()
                Thread.Sleep(10)
            End While
            Assert.True(waited)
            Assert.Equal(owner, invokedOn)
            Assert.Equal(owner, begunOn)
        End Using
    End Sub

End Class
