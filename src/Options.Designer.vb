<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Options
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblFont = New System.Windows.Forms.Label()
        Me.cmbFont = New System.Windows.Forms.ComboBox()
        Me.lblFontSize = New System.Windows.Forms.Label()
        Me.nudFontSize = New System.Windows.Forms.NumericUpDown()
        Me.lblStyle = New System.Windows.Forms.Label()
        Me.cmbStyle = New System.Windows.Forms.ComboBox()
        Me.lblWorkingSpace = New System.Windows.Forms.Label()
        Me.cmbWorkingSpace = New System.Windows.Forms.ComboBox()
        Me.chkFormulae = New System.Windows.Forms.CheckBox()
        Me.chkExamples = New System.Windows.Forms.CheckBox()
        Me.chkHideAnswers = New System.Windows.Forms.CheckBox()
        Me.lblMargins = New System.Windows.Forms.Label()
        Me.nudMarginTop = New System.Windows.Forms.NumericUpDown()
        Me.nudMarginBottom = New System.Windows.Forms.NumericUpDown()
        Me.nudMarginLeft = New System.Windows.Forms.NumericUpDown()
        Me.nudMarginRight = New System.Windows.Forms.NumericUpDown()
        Me.lblSpcBeforeMain = New System.Windows.Forms.Label()
        Me.nudSpcBeforeMain = New System.Windows.Forms.NumericUpDown()
        Me.lblSpcBeforeSub = New System.Windows.Forms.Label()
        Me.nudSpcBeforeSub = New System.Windows.Forms.NumericUpDown()
        Me.butClose = New System.Windows.Forms.Button()
        CType(Me.nudFontSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMarginTop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMarginBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMarginLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudMarginRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudSpcBeforeMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudSpcBeforeSub, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblFont
        '
        Me.lblFont.Location = New System.Drawing.Point(12, 15)
        Me.lblFont.Name = "lblFont"
        Me.lblFont.Size = New System.Drawing.Size(130, 20)
        Me.lblFont.Text = "Font"
        '
        'cmbFont
        '
        Me.cmbFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFont.Location = New System.Drawing.Point(150, 12)
        Me.cmbFont.Name = "cmbFont"
        Me.cmbFont.Size = New System.Drawing.Size(170, 21)
        Me.cmbFont.TabIndex = 0
        '
        'lblFontSize
        '
        Me.lblFontSize.Location = New System.Drawing.Point(12, 44)
        Me.lblFontSize.Name = "lblFontSize"
        Me.lblFontSize.Size = New System.Drawing.Size(130, 20)
        Me.lblFontSize.Text = "Font size"
        '
        'nudFontSize
        '
        Me.nudFontSize.Location = New System.Drawing.Point(150, 41)
        Me.nudFontSize.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.nudFontSize.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudFontSize.Name = "nudFontSize"
        Me.nudFontSize.Size = New System.Drawing.Size(60, 20)
        Me.nudFontSize.TabIndex = 1
        Me.nudFontSize.Value = New Decimal(New Integer() {12, 0, 0, 0})
        '
        'lblStyle
        '
        Me.lblStyle.Location = New System.Drawing.Point(12, 73)
        Me.lblStyle.Name = "lblStyle"
        Me.lblStyle.Size = New System.Drawing.Size(130, 20)
        Me.lblStyle.Text = "Answer style"
        '
        'cmbStyle
        '
        Me.cmbStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStyle.Items.AddRange(New Object() {"None", "Underline", "Box", "Red box", "Blue box"})
        Me.cmbStyle.Location = New System.Drawing.Point(150, 70)
        Me.cmbStyle.Name = "cmbStyle"
        Me.cmbStyle.Size = New System.Drawing.Size(170, 21)
        Me.cmbStyle.TabIndex = 2
        '
        'lblWorkingSpace
        '
        Me.lblWorkingSpace.Location = New System.Drawing.Point(12, 102)
        Me.lblWorkingSpace.Name = "lblWorkingSpace"
        Me.lblWorkingSpace.Size = New System.Drawing.Size(130, 20)
        Me.lblWorkingSpace.Text = "Working space"
        '
        'cmbWorkingSpace
        '
        Me.cmbWorkingSpace.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWorkingSpace.Items.AddRange(New Object() {"None", "Small", "Medium", "Large", "Extra large"})
        Me.cmbWorkingSpace.Location = New System.Drawing.Point(150, 99)
        Me.cmbWorkingSpace.Name = "cmbWorkingSpace"
        Me.cmbWorkingSpace.Size = New System.Drawing.Size(170, 21)
        Me.cmbWorkingSpace.TabIndex = 3
        '
        'chkFormulae
        '
        Me.chkFormulae.Location = New System.Drawing.Point(12, 128)
        Me.chkFormulae.Name = "chkFormulae"
        Me.chkFormulae.Size = New System.Drawing.Size(300, 22)
        Me.chkFormulae.TabIndex = 4
        Me.chkFormulae.Text = "Print formulae"
        '
        'chkExamples
        '
        Me.chkExamples.Location = New System.Drawing.Point(12, 152)
        Me.chkExamples.Name = "chkExamples"
        Me.chkExamples.Size = New System.Drawing.Size(300, 22)
        Me.chkExamples.TabIndex = 5
        Me.chkExamples.Text = "Include examples"
        '
        'chkHideAnswers
        '
        Me.chkHideAnswers.Location = New System.Drawing.Point(12, 176)
        Me.chkHideAnswers.Name = "chkHideAnswers"
        Me.chkHideAnswers.Size = New System.Drawing.Size(300, 22)
        Me.chkHideAnswers.TabIndex = 6
        Me.chkHideAnswers.Text = "Hide answers"
        '
        'lblMargins
        '
        Me.lblMargins.Location = New System.Drawing.Point(12, 207)
        Me.lblMargins.Name = "lblMargins"
        Me.lblMargins.Size = New System.Drawing.Size(308, 20)
        Me.lblMargins.Text = "Margins (mm): top, bottom, left, right"
        '
        'nudMarginTop
        '
        Me.nudMarginTop.Location = New System.Drawing.Point(12, 230)
        Me.nudMarginTop.Name = "nudMarginTop"
        Me.nudMarginTop.Size = New System.Drawing.Size(60, 20)
        Me.nudMarginTop.TabIndex = 7
        '
        'nudMarginBottom
        '
        Me.nudMarginBottom.Location = New System.Drawing.Point(90, 230)
        Me.nudMarginBottom.Name = "nudMarginBottom"
        Me.nudMarginBottom.Size = New System.Drawing.Size(60, 20)
        Me.nudMarginBottom.TabIndex = 8
        '
        'nudMarginLeft
        '
        Me.nudMarginLeft.Location = New System.Drawing.Point(168, 230)
        Me.nudMarginLeft.Name = "nudMarginLeft"
        Me.nudMarginLeft.Size = New System.Drawing.Size(60, 20)
        Me.nudMarginLeft.TabIndex = 9
        '
        'nudMarginRight
        '
        Me.nudMarginRight.Location = New System.Drawing.Point(246, 230)
        Me.nudMarginRight.Name = "nudMarginRight"
        Me.nudMarginRight.Size = New System.Drawing.Size(60, 20)
        Me.nudMarginRight.TabIndex = 10
        '
        'lblSpcBeforeMain
        '
        Me.lblSpcBeforeMain.Location = New System.Drawing.Point(12, 265)
        Me.lblSpcBeforeMain.Name = "lblSpcBeforeMain"
        Me.lblSpcBeforeMain.Size = New System.Drawing.Size(130, 20)
        Me.lblSpcBeforeMain.Text = "Space before question"
        '
        'nudSpcBeforeMain
        '
        Me.nudSpcBeforeMain.DecimalPlaces = 1
        Me.nudSpcBeforeMain.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.nudSpcBeforeMain.Location = New System.Drawing.Point(150, 262)
        Me.nudSpcBeforeMain.Name = "nudSpcBeforeMain"
        Me.nudSpcBeforeMain.Size = New System.Drawing.Size(60, 20)
        Me.nudSpcBeforeMain.TabIndex = 11
        '
        'lblSpcBeforeSub
        '
        Me.lblSpcBeforeSub.Location = New System.Drawing.Point(12, 294)
        Me.lblSpcBeforeSub.Name = "lblSpcBeforeSub"
        Me.lblSpcBeforeSub.Size = New System.Drawing.Size(130, 20)
        Me.lblSpcBeforeSub.Text = "Space before part"
        '
        'nudSpcBeforeSub
        '
        Me.nudSpcBeforeSub.DecimalPlaces = 1
        Me.nudSpcBeforeSub.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.nudSpcBeforeSub.Location = New System.Drawing.Point(150, 291)
        Me.nudSpcBeforeSub.Name = "nudSpcBeforeSub"
        Me.nudSpcBeforeSub.Size = New System.Drawing.Size(60, 20)
        Me.nudSpcBeforeSub.TabIndex = 12
        '
        'butClose
        '
        Me.butClose.Location = New System.Drawing.Point(245, 322)
        Me.butClose.Name = "butClose"
        Me.butClose.Size = New System.Drawing.Size(75, 25)
        Me.butClose.TabIndex = 13
        Me.butClose.Text = "Close"
        '
        'Options
        '
        Me.CancelButton = Me.butClose
        Me.ClientSize = New System.Drawing.Size(332, 359)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblFont, Me.cmbFont, Me.lblFontSize, Me.nudFontSize, Me.lblStyle, Me.cmbStyle, Me.lblWorkingSpace, Me.cmbWorkingSpace, Me.chkFormulae, Me.chkExamples, Me.chkHideAnswers, Me.lblMargins, Me.nudMarginTop, Me.nudMarginBottom, Me.nudMarginLeft, Me.nudMarginRight, Me.lblSpcBeforeMain, Me.nudSpcBeforeMain, Me.lblSpcBeforeSub, Me.nudSpcBeforeSub, Me.butClose})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Options"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Options"
        CType(Me.nudFontSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMarginTop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMarginBottom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMarginLeft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudMarginRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudSpcBeforeMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudSpcBeforeSub, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblFont As System.Windows.Forms.Label
    Friend WithEvents cmbFont As System.Windows.Forms.ComboBox
    Friend WithEvents lblFontSize As System.Windows.Forms.Label
    Friend WithEvents nudFontSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblStyle As System.Windows.Forms.Label
    Friend WithEvents cmbStyle As System.Windows.Forms.ComboBox
    Friend WithEvents lblWorkingSpace As System.Windows.Forms.Label
    Friend WithEvents cmbWorkingSpace As System.Windows.Forms.ComboBox
    Friend WithEvents chkFormulae As System.Windows.Forms.CheckBox
    Friend WithEvents chkExamples As System.Windows.Forms.CheckBox
    Friend WithEvents chkHideAnswers As System.Windows.Forms.CheckBox
    Friend WithEvents lblMargins As System.Windows.Forms.Label
    Friend WithEvents nudMarginTop As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudMarginBottom As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudMarginLeft As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudMarginRight As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblSpcBeforeMain As System.Windows.Forms.Label
    Friend WithEvents nudSpcBeforeMain As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblSpcBeforeSub As System.Windows.Forms.Label
    Friend WithEvents nudSpcBeforeSub As System.Windows.Forms.NumericUpDown
    Friend WithEvents butClose As System.Windows.Forms.Button
End Class
