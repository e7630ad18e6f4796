''' <summary>
''' ExtCombo extends ComboBox with four additions: owner drawing in DropDownList style, a selection
''' color whose text color is picked automatically for contrast, an optional key/value item list,
''' and a switch that silences change events. addItem collects eComboItem entries in a BindingList
''' and binds it as the DataSource once, with value shown and key as the value. clear removes that
''' binding. The SelectedValue setter matches a value against ValueMember, or writes Text when there
''' is none, and raises SelectedValueChanged only while EventsEnabled is True. OnDropDown widens the
''' list to fit the longest addItem text, and the mouse wheel is ignored unless the control has
''' focus.
''' </summary>
Public Class ExtCombo
    Inherits ComboBox

    'a local cache of colors
    Private selectionBackgroundColor As Color = SystemColors.Highlight
    ''' <summary>
    ''' Text color for selected items, always derived from the selection background by getContrast,
    ''' both in the constructor and whenever SelectionColor is set.
    ''' </summary>
    Private selectionForegroundColor As Color
    ''' <summary>
    ''' Becomes True when addItem first binds _items as the DataSource; clear sets it back so the
    ''' next addItem binds again.
    ''' </summary>
    Private _usingEComboItems As Boolean = False
    ''' <summary>
    ''' Because this is a BindingList, items added after binding reach the control through its
    ''' change notifications without rebinding.
    ''' </summary>
    Private _items As New System.ComponentModel.BindingList(Of eComboItem)

    <System.ComponentModel.Category("Appearance"), _
    System.ComponentModel.Description("The selection background color")> _
    Public Property SelectionColor() As Color
        Get
            Return selectionBackgroundColor
        End Get
        Set(ByVal value As Color)
            selectionBackgroundColor = value
            selectionForegroundColor = getContrast(value)
        End Set
    End Property

    Private _eventsEnabled As Boolean = True
    ''' <summary>
    ''' While False, the overridden On... methods below return without raising their events, and the
    ''' SelectedValue setter skips its own SelectedValueChanged.
    ''' </summary>
    Public Property EventsEnabled As Boolean
        Get
            Return _eventsEnabled
        End Get
        Set
            _eventsEnabled = Value
        End Set
    End Property

    Public Overloads Property SelectedValue() As Object
        Get
            ' Without a ValueMember, the value is simply the displayed text.
            If String.IsNullOrEmpty(ValueMember) Then Return Text
            Return CStr(MyBase.SelectedValue)
        End Get
        Set(ByVal Value As Object)
            If DesignMode Then Exit Property
            ' Both sides are compared as strings with Nothing treated as empty, so a current "ABC"
            ' and a new "abc" count as equal and leave the selection alone.
            Dim current = If(String.IsNullOrEmpty(ValueMember), Text, SelectedValue)
            Dim currentValue As String = If(current Is Nothing, String.Empty, Convert.ToString(current))
            Dim newValue As String = If(Value Is Nothing, String.Empty, Convert.ToString(Value))

            If Not String.Equals(currentValue, newValue, StringComparison.OrdinalIgnoreCase) Then
                If Not String.IsNullOrEmpty(ValueMember) Then
                    If Value IsNot Nothing AndAlso Not String.IsNullOrEmpty(Convert.ToString(Value)) Then
                        ' Selects the first item whose ValueMember property, as a string, matches
                        ' case-insensitively; if none matches, FirstOrDefault yields Nothing and
                        ' SelectedItem is set to Nothing.
                        SelectedItem = (From i In Items.OfType(Of Object)() Where String.Equals(Convert.ToString(FilterItemOnProperty(i, ValueMember)), newValue, StringComparison.OrdinalIgnoreCase)).FirstOrDefault()
                    Else
                        ' An empty value selects the first item in DropDownList style and clears
                        ' the selection in the other styles.
                        If DropDownStyle = ComboBoxStyle.DropDownList Then
                            SelectedIndex = 0
                        Else
                            SelectedIndex = -1
                        End If
                    End If
                Else
                    Text = If(Value IsNot Nothing, Value.ToString(), String.Empty)
                End If
            End If
            ' This is raised after every assignment, even when the value did not change, as long
            ' as events are enabled.
            If _eventsEnabled Then
                MyBase.OnSelectedValueChanged(New EventArgs)
            End If
            Me.Refresh()
        End Set
    End Property

    Public Sub New()
        IntegralHeight = False
        ' At construction DropDownStyle still has its ComboBox default, so the autocomplete branch
        ' normally runs; the DropDownStyleChanged handler switches DrawMode later.
        If DropDownStyle = ComboBoxStyle.DropDownList Then
            DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed
        Else
            AutoCompleteMode = AutoCompleteMode.Append
            AutoCompleteSource = AutoCompleteSource.ListItems
        End If

        selectionForegroundColor = getContrast(selectionBackgroundColor)

    End Sub

    Private Function getContrast(ByVal srcColor As Color) As Color
        Try
            ' Weighted brightness on a 0 to 255 scale; for example (0,120,215) gives (0 + 70440 +
            ' 24510) / 1000 = 94.95, below 131.5, so the text is white.
            Dim luminosity As Double = ((srcColor.R * 299) + (srcColor.G * 587) + (srcColor.B * 114)) / 1000
            If luminosity >= 131.5 Then
                Return Color.Black
            Else
                Return Color.White
            End If

        Catch ex As Exception
            Return Color.Black
        End Try
    End Function


    ''' <summary>
    ''' For an owner-drawn, v.dropdownlist style combobox. 
    ''' Override the 'drawItem' sub.
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="evt"></param>
    ''' <remarks></remarks>
    Public Sub DrawItem(ByVal obj As Object, ByVal evt As System.Windows.Forms.DrawItemEventArgs) Handles MyBase.DrawItem
        Dim idx As Integer
        ' The index is -1 when there is no item to draw; that case is drawn using item 0.
        idx = IIf(evt.Index >= 0, evt.Index, 0)
        Dim drBounds As Rectangle = evt.Bounds
        Dim clFore As Color = obj.ForeColor

        'new 7/5/18 - drawitem only seems to release the 'splitbutton' of the dropdown control padding filled when letters typed in quick succession.
        'need to be sure to cover the whole area.
        evt.Graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        ' A rectangle at Top 3 gets only the control's BackColor, with no selected or disabled
        ' colors.
        If evt.Bounds.Top = 3 Then
            'drawitem needs to fill at least the top and bottom of the control on the first item...for some reason, the area becomes a none-drawing vortex. 
            Using backBrush As New SolidBrush(obj.BackColor)
                evt.Graphics.FillRectangle(backBrush, drBounds)
            End Using
        Else
            Dim clBack As Color
            ' A disabled control gets a light gray background and gray text whatever the selection
            ' state.
            If Not obj.Enabled Then
                clBack = Color.FromArgb(240, 240, 240)
                clFore = SystemColors.GrayText
            Else
                If (evt.State And DrawItemState.Selected) = DrawItemState.Selected Then
                    clBack = selectionBackgroundColor
                    clFore = selectionForegroundColor
                Else
                    clBack = SystemColors.Window
                End If
            End If
            Using backBrush As New SolidBrush(clBack)
                evt.Graphics.FillRectangle(backBrush, drBounds)
            End Using
        End If

        ' With an empty list only the background and focus rectangle are drawn.
        If Items.Count > 0 Then
            Dim itemText As String
            ' DataRowView items show their "value" column; any other item shows ToString, which
            ' for eComboItem is its value.
            If TypeOf Items(idx) Is System.Data.DataRowView Then
                itemText = CStr(Items(idx).item("value"))
            Else
                itemText = Items(idx).ToString()
            End If
            Using foreBrush As New SolidBrush(clFore)
                evt.Graphics.DrawString(itemText, evt.Font, foreBrush, evt.Bounds, StringFormat.GenericDefault)
            End Using
        End If
        evt.DrawFocusRectangle()
    End Sub

    Private Sub ExtCombo_DropDownStyleChanged(ByVal sender As Object, _
        ByVal e As EventArgs) Handles MyBase.DropDownStyleChanged
        ' Owner drawing applies only to DropDownList; other styles go back to normal drawing with
        ' an editable text area.
        If DropDownStyle = ComboBoxStyle.DropDownList Then
            DrawMode = DrawMode.OwnerDrawFixed
        Else
            DrawMode = DrawMode.Normal
        End If
    End Sub

    Public Sub addItem(ByVal key As String, ByVal value As String)
        Dim item As New eComboItem(key, value)
        _items.Add(item)
        ' Binding happens only on the first add, setting DisplayMember and ValueMember before
        ' DataSource so the list shows values and returns keys.
        If Me._usingEComboItems = False Then
            Me._usingEComboItems = True
            Me.DisplayMember = "value"
            Me.ValueMember = "key"
            Me.DataSource = Me._items
        End If
    End Sub

    Public Sub clear()
        Me._items.Clear()
        Me._usingEComboItems = False
        ' Unbinding lets Items be filled directly again, or rebuilt by later addItem calls.
        Me.DataSource = Nothing
    End Sub

    Protected Overrides Sub OnDropDown(e As EventArgs)
        Dim g As Graphics = Me.CreateGraphics
        ' The padding is 10 pixels, plus the scrollbar width when there are more items than
        ' MaxDropDownItems and a scrollbar will show.
        Dim ddpad As Integer = If(Me._items.Count > Me.MaxDropDownItems, _
                                SystemInformation.VerticalScrollBarWidth, _
                                0) + 10
        ' Starting from the current DropDownWidth means the list only grows across openings and
        ' never shrinks.
        Dim maxwidth As Integer = Me.DropDownWidth

        ' Only addItem entries are measured; items supplied any other way leave the width as it
        ' is.
        For i = 0 To Me._items.Count - 1

            ' For example, text 90.4 pixels wide with padding 10 gives CInt(100.4) = 100.
            Dim w As Integer = CInt(g.MeasureString(Me._items(i).value, Me.Font).Width + ddpad)
            If (w > maxwidth) Then maxwidth = w
        Next
        g.Dispose()
        Me.DropDownWidth = maxwidth
        ' The width is set before the base call so it takes effect when the list opens.
        MyBase.OnDropDown(e)
    End Sub

    Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
        ' This override and the five after it drop the event entirely while EventsEnabled is
        ' False, so handlers attached to the control never see it.
        If Not _eventsEnabled Then Exit Sub
        MyBase.OnSelectedIndexChanged(e)
    End Sub

    Protected Overrides Sub OnSelectedValueChanged(e As EventArgs)
        If Not _eventsEnabled Then Exit Sub
        MyBase.OnSelectedValueChanged(e)
    End Sub

    Protected Overrides Sub OnBindingContextChanged(e As EventArgs)
        If Not _eventsEnabled Then Exit Sub
        MyBase.OnBindingContextChanged(e)
    End Sub

    Protected Overrides Sub OnSelectedItemChanged(e As EventArgs)
        If Not _eventsEnabled Then Exit Sub
        MyBase.OnSelectedItemChanged(e)
    End Sub

    Protected Overrides Sub OnValueMemberChanged(e As EventArgs)
        If Not _eventsEnabled Then Exit Sub
        MyBase.OnValueMemberChanged(e)
    End Sub

    Protected Overrides Sub OnTextChanged(e As EventArgs)
        If Not _eventsEnabled Then Exit Sub
        MyBase.OnTextChanged(e)
    End Sub

    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Wheel input over an unfocused combo is marked handled, so scrolling past it does not
        ' change its selection.
        If Not Me.Focused Then
            CType(e, Windows.Forms.HandledMouseEventArgs).Handled = True
        Else
            MyBase.OnMouseWheel(e)
        End If


    End Sub


End Class

Friend Class eComboItem
    Public Sub New(ByVal key As String, ByVal value As String)
        _key = key
        _value = value
    End Sub

    Private _key As String
    Public ReadOnly Property key() As String
        Get
            Return _key
        End Get
    End Property

    Private _value As String
    Public ReadOnly Property value() As String
        Get
            Return _value
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return _value
    End Function
End Class
