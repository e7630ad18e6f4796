<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMsgBox
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla tramite l'editor del codice sorgente.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMsgBox))
        Me.mIcon = New System.Windows.Forms.PictureBox()
        Me.htmlText = New System.Windows.Forms.WebBrowser()
        Me.pnButtons = New System.Windows.Forms.Panel()
        Me.btnContainer = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnSecond = New PrireMex.ExtButton()
        Me.btnFirst = New PrireMex.ExtButton()
        Me.btnThird = New PrireMex.ExtButton()
        Me.TimerChiusura = New System.Windows.Forms.Timer(Me.components)
        Me.TimerContatore = New System.Windows.Forms.Timer(Me.components)
        Me.pnlContent = New System.Windows.Forms.Panel()
        CType(Me.mIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnButtons.SuspendLayout()
        Me.btnContainer.SuspendLayout()
        Me.pnlContent.SuspendLayout()
        Me.SuspendLayout()
        '
        'mIcon
        '
        Me.mIcon.Image = CType(resources.GetObject("mIcon.Image"), System.Drawing.Image)
        Me.mIcon.Location = New System.Drawing.Point(12, 12)
        Me.mIcon.Name = "mIcon"
        Me.mIcon.Size = New System.Drawing.Size(32, 32)
        Me.mIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.mIcon.TabIndex = 7
        Me.mIcon.TabStop = False
        '
        'htmlText
        '
        Me.htmlText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.htmlText.IsWebBrowserContextMenuEnabled = False
        Me.htmlText.Location = New System.Drawing.Point(0, 0)
        Me.htmlText.MinimumSize = New System.Drawing.Size(20, 20)
        Me.htmlText.Name = "htmlText"
        Me.htmlText.ScriptErrorsSuppressed = True
        Me.htmlText.ScrollBarsEnabled = False
        Me.htmlText.Size = New System.Drawing.Size(401, 95)
        Me.htmlText.TabIndex = 8
        Me.htmlText.WebBrowserShortcutsEnabled = False
        '
        'pnButtons
        '
        Me.pnButtons.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnButtons.Controls.Add(Me.btnContainer)
        Me.pnButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnButtons.Location = New System.Drawing.Point(0, 136)
        Me.pnButtons.Name = "pnButtons"
        Me.pnButtons.Size = New System.Drawing.Size(460, 46)
        Me.pnButtons.TabIndex = 2
        '
        'btnContainer
        '
        Me.btnContainer.Controls.Add(Me.btnSecond)
        Me.btnContainer.Controls.Add(Me.btnFirst)
        Me.btnContainer.Controls.Add(Me.btnThird)
        Me.btnContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnContainer.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.btnContainer.Location = New System.Drawing.Point(0, 0)
        Me.btnContainer.Name = "btnContainer"
        Me.btnContainer.Padding = New System.Windows.Forms.Padding(0, 7, 7, 0)
        Me.btnContainer.Size = New System.Drawing.Size(460, 46)
        Me.btnContainer.TabIndex = 9
        '
        'btnSecond
        '
        Me.btnSecond.BorderColor = System.Drawing.Color.Transparent
        Me.btnSecond.ColorFillSolid = System.Drawing.Color.FromArgb(CType(CType(207, Byte), Integer), CType(CType(216, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.btnSecond.Corners.All = CType(0, Short)
        Me.btnSecond.Corners.LowerLeft = CType(0, Short)
        Me.btnSecond.Corners.LowerRight = CType(0, Short)
        Me.btnSecond.Corners.UpperLeft = CType(0, Short)
        Me.btnSecond.Corners.UpperRight = CType(0, Short)
        Me.btnSecond.DimFactorHover = 20
        Me.btnSecond.FillType = PrireMex.ExtButton.eFillType.Solid
        Me.btnSecond.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.btnSecond.ImageIndex = 0
        Me.btnSecond.ImageMargin = New System.Windows.Forms.Padding(0)
        Me.btnSecond.Location = New System.Drawing.Point(369, 10)
        Me.btnSecond.Margin = New System.Windows.Forms.Padding(12, 3, 3, 3)
        Me.btnSecond.Name = "btnSecond"
        Me.btnSecond.SideImageBehindText = True
        Me.btnSecond.Size = New System.Drawing.Size(81, 27)
        Me.btnSecond.TabIndex = 2
        Me.btnSecond.Text = "Si"
        Me.btnSecond.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSecond.UseVisualStyleBackColor = False
        Me.btnSecond.VisualStyle = False
        Me.btnSecond.VisualStyleBaseStyle = PrireMex.ExtButton.VisualStyles.Usa_Stile_Base
        '
        'btnFirst
        '
        Me.btnFirst.BorderColor = System.Drawing.Color.Transparent
        Me.btnFirst.ColorFillSolid = System.Drawing.Color.FromArgb(CType(CType(207, Byte), Integer), CType(CType(216, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.btnFirst.Corners.All = CType(0, Short)
        Me.btnFirst.Corners.LowerLeft = CType(0, Short)
        Me.btnFirst.Corners.LowerRight = CType(0, Short)
        Me.btnFirst.Corners.UpperLeft = CType(0, Short)
        Me.btnFirst.Corners.UpperRight = CType(0, Short)
        Me.btnFirst.DimFactorHover = 20
        Me.btnFirst.FillType = PrireMex.ExtButton.eFillType.Solid
        Me.btnFirst.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.btnFirst.ImageIndex = 0
        Me.btnFirst.ImageMargin = New System.Windows.Forms.Padding(0)
        Me.btnFirst.Location = New System.Drawing.Point(273, 10)
        Me.btnFirst.Margin = New System.Windows.Forms.Padding(12, 3, 3, 3)
        Me.btnFirst.Name = "btnFirst"
        Me.btnFirst.SideImageBehindText = True
        Me.btnFirst.Size = New System.Drawing.Size(81, 27)
        Me.btnFirst.TabIndex = 3
        Me.btnFirst.Text = "Ok"
        Me.btnFirst.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnFirst.UseVisualStyleBackColor = False
        Me.btnFirst.VisualStyle = False
        Me.btnFirst.VisualStyleBaseStyle = PrireMex.ExtButton.VisualStyles.Usa_Stile_Base
        '
        'btnThird
        '
        Me.btnThird.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnThird.BorderColor = System.Drawing.Color.Transparent
        Me.btnThird.ColorFillSolid = System.Drawing.Color.FromArgb(CType(CType(207, Byte), Integer), CType(CType(216, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.btnThird.Corners.All = CType(0, Short)
        Me.btnThird.Corners.LowerLeft = CType(0, Short)
        Me.btnThird.Corners.LowerRight = CType(0, Short)
        Me.btnThird.Corners.UpperLeft = CType(0, Short)
        Me.btnThird.Corners.UpperRight = CType(0, Short)
        Me.btnThird.DimFactorHover = 20
        Me.btnThird.FillType = PrireMex.ExtButton.eFillType.Solid
        Me.btnThird.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.btnThird.ImageIndex = 0
        Me.btnThird.ImageMargin = New System.Windows.Forms.Padding(0)
        Me.btnThird.Location = New System.Drawing.Point(175, 10)
        Me.btnThird.Margin = New System.Windows.Forms.Padding(12, 3, 3, 3)
        Me.btnThird.Name = "btnThird"
        Me.btnThird.SideImageBehindText = True
        Me.btnThird.Size = New System.Drawing.Size(83, 27)
        Me.btnThird.TabIndex = 4
        Me.btnThird.Text = "No"
        Me.btnThird.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnThird.UseVisualStyleBackColor = False
        Me.btnThird.VisualStyle = False
        Me.btnThird.VisualStyleBaseStyle = PrireMex.ExtButton.VisualStyles.Usa_Stile_Base
        '
        'TimerChiusura
        '
        Me.TimerChiusura.Interval = 3000
        '
        'TimerContatore
        '
        Me.TimerContatore.Interval = 1000
        '
        'pnlContent
        '
        Me.pnlContent.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlContent.BackColor = System.Drawing.Color.White
        Me.pnlContent.Controls.Add(Me.htmlText)
        Me.pnlContent.Location = New System.Drawing.Point(50, 12)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Size = New System.Drawing.Size(401, 95)
        Me.pnlContent.TabIndex = 9
        '
        'frmMsgBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(460, 182)
        Me.ControlBox = False
        Me.Controls.Add(Me.mIcon)
        Me.Controls.Add(Me.pnButtons)
        Me.Controls.Add(Me.pnlContent)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 29)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(457, 184)
        Me.Name = "frmMsgBox"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "ShowMessageBox"
        Me.TopMost = True
        CType(Me.mIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnButtons.ResumeLayout(False)
        Me.btnContainer.ResumeLayout(False)
        Me.pnlContent.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents mIcon As System.Windows.Forms.PictureBox
    Private WithEvents pnButtons As System.Windows.Forms.Panel
    Friend WithEvents TimerChiusura As System.Windows.Forms.Timer
    Friend WithEvents TimerContatore As System.Windows.Forms.Timer
    Friend WithEvents btnContainer As FlowLayoutPanel
    Friend WithEvents btnSecond As ExtButton
    Friend WithEvents btnFirst As ExtButton
    Friend WithEvents btnThird As ExtButton
    Friend WithEvents htmlText As WebBrowser
    Friend WithEvents pnlContent As Panel
End Class
