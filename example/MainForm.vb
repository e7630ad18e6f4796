''' <summary>
''' A caller's form: an ExtCombo, a ctlColorBlend and a button that asks with PrireMex.MsgBox.
''' </summary>
Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' The tests show that a DropDownList ExtCombo draws its own entries, and that SelectionColor
    ''' sets the background of the selected entry.
    ''' </summary>
    Private ReadOnly language As New PrireMex.ExtCombo With {.DropDownStyle = ComboBoxStyle.DropDownList, .SelectionColor = Color.SteelBlue, .Location = New Point(12, 12), .Width = 220}
    Private ReadOnly strip As New PrireMex.ctlColorBlend With {.Location = New Point(12, 44), .Size = New Size(220, 24)}
    Private ReadOnly ask As New Button With {.Text = "Salva...", .Location = New Point(12, 80)}
    Private ReadOnly answer As New Label With {.Location = New Point(100, 85), .AutoSize = True}

    Public Sub New()
        Text = "PrireMex"
        ClientSize = New Size(244, 116)
        ' addItem takes the key first and the shown text second; the list shows "Italiano" and
        ' SelectedValue gives back "it".
        language.addItem("it", "Italiano")
        language.addItem("en", "English")
        language.addItem("de", "Deutsch")
        ' Positions run from 0 at the left end to 1 at the right end, so this strip blends red,
        ' then yellow at the middle, then green.
        strip.addPoint(0, Color.Red, False)
        strip.addPoint(0.5, Color.Yellow, False)
        strip.addPoint(1, Color.Green, True)
        Controls.AddRange({language, strip, ask, answer})
        ' The "|"-separated captions rename the three YesNoCancel buttons; the label then shows
        ' the name of the DialogResult, for example Cancel for the third button.
        AddHandler ask.Click, Sub() answer.Text = PrireMex.MsgBox.Show("Salvare le modifiche?", "Esempio", MessageBoxButtons.YesNoCancel,
                                                                    PrireMex.MsgBox.Icon.Domanda, "Salva|Non salvare|Annulla").ToString()
    End Sub

    ''' <summary>
    ''' Windows Forms expects its UI thread to be a single-threaded apartment.
    ''' </summary>
    <STAThread>
    Public Shared Sub Main()
        Application.Run(New MainForm)
    End Sub
End Class
