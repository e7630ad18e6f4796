' Shows a message-box-style dialog whose text is rendered as HTML in a WebBrowser control, with
' optional icon, up to three buttons and an optional auto-close countdown. The caller sets
' secondsBeforeCloseMsgbox if wanted, calls setMessage to fill text, icon and buttons, then shows
' the form and reads result after it closes. When the browser finishes loading, the form height is
' fitted to the rendered content. Each button click, and the close timer, maps the chosen button
' to a DialogResult according to the button set kept in _buttons.
Imports System.Text
Imports System.Resources
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports mshtml
Friend Class frmMsgBox
    ''' <summary>
    ''' Set only by the click handlers and the close timer; if the form closes any other way it
    ''' keeps its default value.
    ''' </summary>
    Friend result As DialogResult
    Private _buttons As MessageBoxButtons
    Private _defaultButton As MessageBoxDefaultButton
    ''' <summary>
    ''' Used directly as the close timer's Interval, so it is in milliseconds; zero or less turns
    ''' the countdown off.
    ''' </summary>
    Public secondsBeforeCloseMsgbox As Integer = 0
    ''' <summary>
    ''' Incremented once per countdown tick and subtracted from the total to build the button
    ''' labels.
    ''' </summary>
    Private secondsElapsed As Integer = 0
    ''' <summary>
    ''' Whole-number scale: 120 DPI gives 1.25, stored as 1; 144 DPI gives 1.5, stored as 2. Every
    ''' designed size below is multiplied by this rounded value; the screen-based height cap is not.
    ''' </summary>
    Private dpiFactor As Integer

    ''' <summary>
    ''' Minimum button width, applied unscaled after text measurement, and also the icon's side
    ''' before DPI scaling.
    ''' </summary>
    Private Const buttonWidth As Integer = 80

    Public Sub New()
        InitializeComponent()
        dpiFactor = getScreenDPI() / 96
    End Sub

    Friend Function getScreenDPI() As Single
        Using g As Graphics = Me.CreateGraphics
            Return g.DpiX
        End Using
    End Function

    Friend Function getDPIFactor() As Single
        Return getScreenDPI() / 96
    End Function

    ''' <summary>
    ''' When called before the window handle exists, it creates the handle and forces this call to
    ''' keep the form hidden.
    ''' </summary>
    Protected Overrides Sub SetVisibleCore(ByVal value As Boolean)
        If Not Me.IsHandleCreated Then
            Me.CreateHandle()
            value = False
        End If
        MyBase.SetVisibleCore(value)
    End Sub

    Private Sub btnFirst_Click() Handles btnFirst.Click
        ' The first button means Abort, OK, Retry or Yes depending on the set; TimerChiusura_Tick
        ' repeats this mapping, so keep the two in step.
        Select Case _buttons
            Case MessageBoxButtons.AbortRetryIgnore
                result = DialogResult.Abort
            Case MessageBoxButtons.OK : result = DialogResult.OK
            Case MessageBoxButtons.OKCancel : result = DialogResult.OK
            Case MessageBoxButtons.RetryCancel : result = DialogResult.Retry
            Case MessageBoxButtons.YesNo : result = DialogResult.Yes
            Case MessageBoxButtons.YesNoCancel : result = DialogResult.Yes
        End Select
        Me.Close()
    End Sub

    Private Sub btnSecond_Click() Handles btnSecond.Click
        ' No OK case: with a single OK button this button stays hidden, so result is left
        ' untouched.
        Select Case _buttons
            Case MessageBoxButtons.AbortRetryIgnore : result = DialogResult.Retry
            Case MessageBoxButtons.OKCancel : result = DialogResult.Cancel
            Case MessageBoxButtons.RetryCancel : result = DialogResult.Cancel
            Case MessageBoxButtons.YesNo : result = DialogResult.No
            Case MessageBoxButtons.YesNoCancel : result = DialogResult.No
        End Select
        Me.Close()
    End Sub

    Private Sub btnThird_Click() Handles btnThird.Click
        ' Only the two three-button sets show this button.
        Select Case _buttons
            Case MessageBoxButtons.AbortRetryIgnore : result = DialogResult.Ignore
            Case MessageBoxButtons.YesNoCancel : result = DialogResult.Cancel
        End Select
        Me.Close()
    End Sub

    Public Sub setMessage(message As String, caption As String, icon As MsgBox.Icon, buttons As MessageBoxButtons, defaultButton As MessageBoxDefaultButton, Optional nomeTasti As String = "")
        Debug.Print("ShowMessageBox: {0}", message)
        _buttons = buttons
        _defaultButton = defaultButton
        ' An empty caption falls back to the running process name.
        If caption = "" Then caption = Process.GetCurrentProcess.ProcessName
        Me.Text = caption
        ' Messages longer than 50 characters widen the form to 600 pixels, times dpiFactor.
        If message.Length > 50 Then
            Me.Width = 600 * dpiFactor
        End If
        Dim sFontSize As Integer = 15 * dpiFactor


        Dim sb As New StringBuilder()
        sb.Append("<html>")
        sb.Append("<head>")
        sb.Append("<meta http-equiv=""X-UA-Compatible"" content=""IE=7"" />")
        sb.Append("<style type ='text/css'>")
        sb.Append("body {
	                background-color: #ffffff;
	                color: #222222;
	                margin: 0 5px 0 5px;
	                padding: 0 5px 10px 5px;         
                    display:inline
                }")
        sb.Append("* {
                    font-family: 'Segoe UI', Helvetica, sans-serif;
                    color: #000;
                    font-weight:550;
                    line-height: 1.5;	                
	                font-size: " & sFontSize & "px
                }")

        sb.Append(".content {
	                display:inline;	                	            
                }")

        sb.Append("</style>")
        sb.Append("</head>")
        sb.Append("<body>")
        sb.Append("<div class='content'>")
        ' The message is appended as raw markup, so callers can pass HTML tags, and any markup
        ' characters in plain text are interpreted.
        sb.Append(message)
        sb.Append("</div>")
        sb.Append("</body></html>")
        htmlText.DocumentText = sb.ToString

        ' This whitespace-collapsed copy is only printed for debugging; the browser gets the
        ' uncollapsed text.
        Dim collapsedHtml As String = sb.ToString()
        collapsedHtml = collapsedHtml.Replace(vbCrLf, "")
        collapsedHtml = collapsedHtml.Replace(vbTab, " ")
        collapsedHtml = Regex.Replace(collapsedHtml, " {2,}", " ")
        Debug.Print(collapsedHtml)

        ' Standard icon values are remapped to the custom icon values; any other value passes
        ' through unchanged.
        Select Case icon
            Case MsgBox.Icon.Asterisk : icon = MsgBox.Icon.Info
            Case MsgBox.Icon.Error : icon = MsgBox.Icon.Errore
            Case MsgBox.Icon.Exclamation : icon = MsgBox.Icon.Alert
            Case MsgBox.Icon.Question : icon = MsgBox.Icon.Domanda
        End Select

        If icon >= 0 Then
            Dim resourceManager As New ResourceManager("PrireMex.Icons", GetType(My.Resources.Icons).Assembly)
            Dim ico As Image
            ' The resource name is "ico_" followed by the icon value minus 1024; a missing
            ' resource leaves the layout and the icon box unchanged.
            ico = resourceManager.GetObject("ico_" & icon - 1024)
            If Not ico Is Nothing Then
                ' Shifting the content panel right and narrowing it by the same amount makes room
                ' for the icon without moving the panel's right edge.
                pnlContent.Left += 50 * dpiFactor
                pnlContent.Width -= 50 * dpiFactor
                mIcon.Image = ico
                mIcon.Size = New Size(buttonWidth * dpiFactor, buttonWidth * dpiFactor)
            End If
        End If

        btnFirst.Visible = False
        btnSecond.Visible = False
        btnThird.Visible = False


        ' Custom names are pipe-separated, in button order; only the Yes/No and Yes/No/Cancel sets
        ' read them, the other sets use fixed labels.
        Dim buttonNames() As String = nomeTasti.Split("|"c)

        Select Case buttons
            Case MessageBoxButtons.AbortRetryIgnore
                btnFirst.Text = "Interrompi"
                btnSecond.Text = "Riprova"
                btnThird.Text = "Ignora"
                btnFirst.Visible = True
                btnSecond.Visible = True
                btnThird.Visible = True
            Case MessageBoxButtons.OK
                btnFirst.Text = "Ok"
                btnFirst.Visible = True
            Case MessageBoxButtons.RetryCancel
                btnFirst.Text = "Riprova"
                btnSecond.Text = "Annulla"
                btnFirst.Visible = True
                btnSecond.Visible = True

            Case MessageBoxButtons.OKCancel
                btnFirst.Text = "Ok"
                btnSecond.Text = "Annulla"
                btnFirst.Visible = True
                btnSecond.Visible = True

            Case MessageBoxButtons.YesNo

                btnFirst.Text = getButtonName(buttonNames, 0, "Si")
                btnSecond.Text = getButtonName(buttonNames, 1, "No")
                btnFirst.Visible = True
                btnSecond.Visible = True
                Using g As Graphics = btnSecond.CreateGraphics
                    ' Width is text width plus 20 pixels times dpiFactor, floored at buttonWidth;
                    ' e.g. text measuring 45 at factor 1 gives 65, raised to 80.
                    btnSecond.Width = g.MeasureString(btnSecond.Text, btnSecond.Font).Width + 20 * dpiFactor
                    If btnSecond.Width < buttonWidth Then
                        btnSecond.Width = buttonWidth
                    End If
                End Using

                Using g As Graphics = btnFirst.CreateGraphics
                    btnFirst.Width = g.MeasureString(btnFirst.Text, btnFirst.Font).Width + 20 * dpiFactor
                    If btnFirst.Width < buttonWidth Then
                        btnFirst.Width = buttonWidth
                    End If
                End Using

            Case MessageBoxButtons.YesNoCancel
                btnFirst.Text = getButtonName(buttonNames, 0, "Si")
                btnSecond.Text = getButtonName(buttonNames, 1, "No")
                btnThird.Text = getButtonName(buttonNames, 2, "Annulla")
                btnFirst.Visible = True
                btnSecond.Visible = True
                btnThird.Visible = True

                Dim g As Graphics = btnFirst.CreateGraphics
                btnThird.Width = g.MeasureString(btnThird.Text, btnThird.Font).Width + 20 * dpiFactor
                If btnThird.Width < buttonWidth Then
                    btnThird.Width = buttonWidth
                End If
                g.Dispose()

                g = btnSecond.CreateGraphics
                btnSecond.Width = g.MeasureString(btnSecond.Text, btnSecond.Font).Width + 20 * dpiFactor
                If btnSecond.Width < buttonWidth Then
                    btnSecond.Width = buttonWidth
                End If
                g.Dispose()

                g = btnFirst.CreateGraphics
                btnFirst.Width = g.MeasureString(btnFirst.Text, btnFirst.Font).Width + 20 * dpiFactor
                If btnFirst.Width < buttonWidth Then
                    btnFirst.Width = buttonWidth
                End If
                g.Dispose()

        End Select
        ' Processes pending window messages before returning to the caller.
        Application.DoEvents()
    End Sub

    'rif 2484. Personalizzazione dei nomi dei bottoni via codice di se'
    Public Function getButtonName(ar() As String, index As Integer, def As String) As String

        ' An upper bound of zero means the split gave a single element, so no pipe was present:
        ' "Conferma" alone yields the defaults for every button, as does an empty string.
        ' "|Chiudi" keeps "Si" for index 0 and "Chiudi" for index 1.
        If ar.GetUpperBound(0) = 0 Then Return def
        If index > ar.GetUpperBound(0) Then Return def
        If ar(index) = "" Then Return def
        Return ar(index)
    End Function

    Private Sub frmMsgBox_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        ' Escape closes the dialog only when OK is the sole button, going through the click
        ' handler so result becomes OK.
        If e.KeyCode = Keys.Escape And _buttons = MessageBoxButtons.OK Then
            btnFirst.PerformClick()
        End If
    End Sub


    Private Sub frmMsgBox_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Application.DoEvents()
        If secondsBeforeCloseMsgbox > 0 Then
            ' The close timer fires once after the whole period; the counter timer only refreshes
            ' the labels.
            TimerChiusura.Interval = secondsBeforeCloseMsgbox
            TimerChiusura.Enabled = True
            TimerContatore.Enabled = True
            ' Base labels are saved before the first refresh appends the remaining time. The third
            ' button is not counted down.
            btnFirst.Tag = btnFirst.Text
            btnSecond.Tag = btnSecond.Text
            aggiornaTasti()
        End If
        ' Focus goes to the requested default button so Enter activates it.
        Select Case _defaultButton
            Case MessageBoxDefaultButton.Button1
                btnFirst.Focus()
            Case MessageBoxDefaultButton.Button2
                btnSecond.Focus()
            Case MessageBoxDefaultButton.Button3
                btnThird.Focus()
        End Select
    End Sub

    Private Sub aggiornaTasti()
        ' "/" yields a Double, so 2500 shows "2.5", then "1.5". The first two labels keep their own
        ' text, kept in Tag when the countdown starts, including custom names.
        btnFirst.Text = btnFirst.Tag & " (" & secondsBeforeCloseMsgbox / 1000 - secondsElapsed & ")"
        btnSecond.Text = btnSecond.Tag & " (" & secondsBeforeCloseMsgbox / 1000 - secondsElapsed & ")"
    End Sub

    Private Sub TimerChiusura_Tick(sender As Object, e As EventArgs) Handles TimerChiusura.Tick
        ' Disabling first stops a second tick from running this again while the form closes.
        TimerChiusura.Enabled = False
        ' Time-out picks the same result as clicking the first button.
        Select Case _buttons
            Case MessageBoxButtons.AbortRetryIgnore
                result = DialogResult.Abort
            Case MessageBoxButtons.OK : result = DialogResult.OK
            Case MessageBoxButtons.OKCancel : result = DialogResult.OK
            Case MessageBoxButtons.RetryCancel : result = DialogResult.Retry
            Case MessageBoxButtons.YesNo : result = DialogResult.Yes
            Case MessageBoxButtons.YesNoCancel : result = DialogResult.Yes
        End Select
        Me.Close()
    End Sub

    Private Sub TimerContatore_Tick(sender As Object, e As EventArgs) Handles TimerContatore.Tick
        secondsElapsed += 1
        aggiornaTasti()
    End Sub

    Private Sub htmlText_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles htmlText.DocumentCompleted
        ' The event can be raised before the whole document is ready; sizing waits until the
        ' control reports Complete.
        If htmlText.ReadyState <> WebBrowserReadyState.Complete Then
            Return
        End If

        Dim maxMsgBoxHeight As Int32
        ' The height cap is 60% of the primary screen height, not scaled by dpiFactor; a
        ' 1080-pixel screen gives 648.
        maxMsgBoxHeight = CInt(Math.Floor(Screen.PrimaryScreen.Bounds.Height * 0.6))


        Dim HTMLDoc As mshtml.IHTMLDocument2 = DirectCast(htmlText.Document.DomDocument, IHTMLDocument2)
        Dim HTMLDocument3 As mshtml.IHTMLDocument3 = DirectCast(htmlText.Document.DomDocument, IHTMLDocument3)

        Dim bodyElement As IHTMLElement2 = HTMLDoc.body
        Dim rootElement As IHTMLElement2 = HTMLDocument3.documentElement


        ' Content size is the larger of the body and root element scroll sizes; only the height
        ' affects layout, the width is printed for debugging.
        Dim msgBoxWidth As Int32 = Math.Max(bodyElement.scrollWidth, rootElement.scrollWidth)
        Dim msgBoxHeight As Int32 = Math.Max(rootElement.scrollHeight, bodyElement.scrollHeight)
        ' Content under 90 pixels is sized as 90 so short messages still get a minimum area.
        If msgBoxHeight < 90 Then
            msgBoxHeight = 90
        End If
        Debug.Print("HTML Width {0} Height {1} PanelHeight {2}", msgBoxWidth, msgBoxHeight, pnlContent.Height)
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable

        ' The height is fitted only while the form is still hidden; once visible it only enables
        ' scrolling and resizing.
        If Not Me.Visible Then
            ' The client height adds content, button strip, panel offset and a 20-pixel margin
            ' times dpiFactor; e.g. 120 + 40 + 10 + 20 = 190, under a 648 cap, so the client
            ' height becomes 190.
            Dim calculatedHeight As Int32 = msgBoxHeight + btnContainer.Height + pnlContent.Top + 20 * dpiFactor
            If calculatedHeight < maxMsgBoxHeight Then
                Me.ClientSize = New Size(Me.ClientSize.Width, calculatedHeight)
            Else
                ' Past the cap the outer form height is set to the cap and the browser scrolls the
                ' rest.
                Me.Height = maxMsgBoxHeight
                htmlText.ScrollBarsEnabled = True
                Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
            End If
            Debug.Print("formHeight: {0}", Me.Height)
        Else
            htmlText.ScrollBarsEnabled = True
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
        End If

    End Sub

    Private Sub btnSecond_Click(sender As Object, e As EventArgs) Handles btnSecond.Click

    End Sub

    Private Sub btnFirst_Click(sender As Object, e As EventArgs) Handles btnFirst.Click

    End Sub

    Private Sub btnThird_Click(sender As Object, e As EventArgs) Handles btnThird.Click

    End Sub


End Class
