Partial Class TabAccordion
    Inherits System.Windows.Forms.UserControl

    'Control overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TabAccordion))
        Me.ImageUtilList = New System.Windows.Forms.ImageList(Me.components)
        Me.fontBut = New System.Windows.Forms.Button()
        Me.addBtn = New System.Windows.Forms.Button()
        Me.deleteBtn = New System.Windows.Forms.Button()
        Me.sectionLBox = New System.Windows.Forms.ListBox()
        Me.orderupBut = New System.Windows.Forms.Button()
        Me.orderdownBut = New System.Windows.Forms.Button()
        Me.passiveGradStylecbox = New System.Windows.Forms.ComboBox()
        Me.activeGradStylecbox = New System.Windows.Forms.ComboBox()
        Me.hovergradstylecbox = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.activestartlibcol = New LMWebCreatorKernelRes10.UCLibColorCombo()
        Me.activeendlibcol = New LMWebCreatorKernelRes10.UCLibColorCombo()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.passiveendlibcol = New LMWebCreatorKernelRes10.UCLibColorCombo()
        Me.passivestartlibcol = New LMWebCreatorKernelRes10.UCLibColorCombo()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.hoverendlibcolor = New LMWebCreatorKernelRes10.UCLibColorCombo()
        Me.hoverstartlibcol = New LMWebCreatorKernelRes10.UCLibColorCombo()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.UcLibBackgroundColor1 = New LMWebCreatorKernelRes10.UCLibColorCombo()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.UcLibBackgroundColor2 = New LMWebCreatorKernelRes10.UCLibColorCombo()
        Me.cbBodyGradientStyle = New System.Windows.Forms.ComboBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageUtilList
        '
        Me.ImageUtilList.ImageStream = CType(resources.GetObject("ImageUtilList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageUtilList.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageUtilList.Images.SetKeyName(0, "font.bmp")
        Me.ImageUtilList.Images.SetKeyName(1, "pencil.bmp")
        '
        'fontBut
        '
        resources.ApplyResources(Me.fontBut, "fontBut")
        Me.fontBut.FlatAppearance.BorderSize = 0
        Me.fontBut.ImageList = Me.ImageUtilList
        Me.fontBut.Name = "fontBut"
        Me.fontBut.UseVisualStyleBackColor = True
        '
        'addBtn
        '
        resources.ApplyResources(Me.addBtn, "addBtn")
        Me.addBtn.Name = "addBtn"
        Me.addBtn.UseVisualStyleBackColor = True
        '
        'deleteBtn
        '
        resources.ApplyResources(Me.deleteBtn, "deleteBtn")
        Me.deleteBtn.Name = "deleteBtn"
        Me.deleteBtn.UseVisualStyleBackColor = True
        '
        'sectionLBox
        '
        resources.ApplyResources(Me.sectionLBox, "sectionLBox")
        Me.sectionLBox.FormattingEnabled = True
        Me.sectionLBox.Name = "sectionLBox"
        '
        'orderupBut
        '
        resources.ApplyResources(Me.orderupBut, "orderupBut")
        Me.orderupBut.Name = "orderupBut"
        Me.orderupBut.UseVisualStyleBackColor = True
        '
        'orderdownBut
        '
        resources.ApplyResources(Me.orderdownBut, "orderdownBut")
        Me.orderdownBut.Name = "orderdownBut"
        Me.orderdownBut.UseVisualStyleBackColor = True
        '
        'passiveGradStylecbox
        '
        resources.ApplyResources(Me.passiveGradStylecbox, "passiveGradStylecbox")
        Me.passiveGradStylecbox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.passiveGradStylecbox.FormattingEnabled = True
        Me.passiveGradStylecbox.Items.AddRange(New Object() {resources.GetString("passiveGradStylecbox.Items"), resources.GetString("passiveGradStylecbox.Items1"), resources.GetString("passiveGradStylecbox.Items2")})
        Me.passiveGradStylecbox.Name = "passiveGradStylecbox"
        '
        'activeGradStylecbox
        '
        resources.ApplyResources(Me.activeGradStylecbox, "activeGradStylecbox")
        Me.activeGradStylecbox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.activeGradStylecbox.FormattingEnabled = True
        Me.activeGradStylecbox.Items.AddRange(New Object() {resources.GetString("activeGradStylecbox.Items"), resources.GetString("activeGradStylecbox.Items1"), resources.GetString("activeGradStylecbox.Items2")})
        Me.activeGradStylecbox.Name = "activeGradStylecbox"
        '
        'hovergradstylecbox
        '
        resources.ApplyResources(Me.hovergradstylecbox, "hovergradstylecbox")
        Me.hovergradstylecbox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.hovergradstylecbox.FormattingEnabled = True
        Me.hovergradstylecbox.Items.AddRange(New Object() {resources.GetString("hovergradstylecbox.Items"), resources.GetString("hovergradstylecbox.Items1"), resources.GetString("hovergradstylecbox.Items2")})
        Me.hovergradstylecbox.Name = "hovergradstylecbox"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'activestartlibcol
        '
        resources.ApplyResources(Me.activestartlibcol, "activestartlibcol")
        Me.activestartlibcol.CheckBoxTrans = False
        Me.activestartlibcol.ComboOffsetX = 70
        Me.activestartlibcol.Couleur = "GlobalSelect"
        Me.activestartlibcol.HideTrans = False
        Me.activestartlibcol.LabelOffsetX = 0
        Me.activestartlibcol.Name = "activestartlibcol"
        Me.activestartlibcol.NoPalette = False
        '
        'activeendlibcol
        '
        resources.ApplyResources(Me.activeendlibcol, "activeendlibcol")
        Me.activeendlibcol.CheckBoxTrans = False
        Me.activeendlibcol.ComboOffsetX = 70
        Me.activeendlibcol.Couleur = "GlobalSelect"
        Me.activeendlibcol.HideTrans = False
        Me.activeendlibcol.LabelOffsetX = 0
        Me.activeendlibcol.Name = "activeendlibcol"
        Me.activeendlibcol.NoPalette = False
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'passiveendlibcol
        '
        resources.ApplyResources(Me.passiveendlibcol, "passiveendlibcol")
        Me.passiveendlibcol.CheckBoxTrans = False
        Me.passiveendlibcol.ComboOffsetX = 70
        Me.passiveendlibcol.Couleur = "GlobalColor2"
        Me.passiveendlibcol.HideTrans = False
        Me.passiveendlibcol.LabelOffsetX = 0
        Me.passiveendlibcol.Name = "passiveendlibcol"
        Me.passiveendlibcol.NoPalette = False
        '
        'passivestartlibcol
        '
        resources.ApplyResources(Me.passivestartlibcol, "passivestartlibcol")
        Me.passivestartlibcol.CheckBoxTrans = False
        Me.passivestartlibcol.ComboOffsetX = 70
        Me.passivestartlibcol.Couleur = "GlobalColor1"
        Me.passivestartlibcol.HideTrans = False
        Me.passivestartlibcol.LabelOffsetX = 0
        Me.passivestartlibcol.Name = "passivestartlibcol"
        Me.passivestartlibcol.NoPalette = False
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'hoverendlibcolor
        '
        resources.ApplyResources(Me.hoverendlibcolor, "hoverendlibcolor")
        Me.hoverendlibcolor.CheckBoxTrans = False
        Me.hoverendlibcolor.ComboOffsetX = 70
        Me.hoverendlibcolor.Couleur = "GlobalRollover"
        Me.hoverendlibcolor.HideTrans = False
        Me.hoverendlibcolor.LabelOffsetX = 0
        Me.hoverendlibcolor.Name = "hoverendlibcolor"
        Me.hoverendlibcolor.NoPalette = False
        '
        'hoverstartlibcol
        '
        resources.ApplyResources(Me.hoverstartlibcol, "hoverstartlibcol")
        Me.hoverstartlibcol.CheckBoxTrans = False
        Me.hoverstartlibcol.ComboOffsetX = 70
        Me.hoverstartlibcol.Couleur = "GlobalRollover"
        Me.hoverstartlibcol.HideTrans = False
        Me.hoverstartlibcol.LabelOffsetX = 0
        Me.hoverstartlibcol.Name = "hoverstartlibcol"
        Me.hoverstartlibcol.NoPalette = False
        '
        'txtTitle
        '
        resources.ApplyResources(Me.txtTitle, "txtTitle")
        Me.txtTitle.Name = "txtTitle"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.hoverendlibcolor)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.hoverstartlibcol)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.hovergradstylecbox)
        Me.GroupBox1.Controls.Add(Me.passiveendlibcol)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.passiveGradStylecbox)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.passivestartlibcol)
        Me.GroupBox1.Controls.Add(Me.activeGradStylecbox)
        Me.GroupBox1.Controls.Add(Me.activeendlibcol)
        Me.GroupBox1.Controls.Add(Me.activestartlibcol)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'UcLibBackgroundColor1
        '
        resources.ApplyResources(Me.UcLibBackgroundColor1, "UcLibBackgroundColor1")
        Me.UcLibBackgroundColor1.CheckBoxTrans = False
        Me.UcLibBackgroundColor1.ComboOffsetX = 64
        Me.UcLibBackgroundColor1.Couleur = "GlobalColor1"
        Me.UcLibBackgroundColor1.HideTrans = False
        Me.UcLibBackgroundColor1.LabelOffsetX = 0
        Me.UcLibBackgroundColor1.Name = "UcLibBackgroundColor1"
        Me.UcLibBackgroundColor1.NoPalette = False
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'UcLibBackgroundColor2
        '
        resources.ApplyResources(Me.UcLibBackgroundColor2, "UcLibBackgroundColor2")
        Me.UcLibBackgroundColor2.CheckBoxTrans = False
        Me.UcLibBackgroundColor2.ComboOffsetX = 64
        Me.UcLibBackgroundColor2.Couleur = "GlobalColor1"
        Me.UcLibBackgroundColor2.HideTrans = False
        Me.UcLibBackgroundColor2.LabelOffsetX = 0
        Me.UcLibBackgroundColor2.Name = "UcLibBackgroundColor2"
        Me.UcLibBackgroundColor2.NoPalette = False
        '
        'cbBodyGradientStyle
        '
        resources.ApplyResources(Me.cbBodyGradientStyle, "cbBodyGradientStyle")
        Me.cbBodyGradientStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbBodyGradientStyle.FormattingEnabled = True
        Me.cbBodyGradientStyle.Items.AddRange(New Object() {resources.GetString("cbBodyGradientStyle.Items"), resources.GetString("cbBodyGradientStyle.Items1"), resources.GetString("cbBodyGradientStyle.Items2"), resources.GetString("cbBodyGradientStyle.Items3"), resources.GetString("cbBodyGradientStyle.Items4")})
        Me.cbBodyGradientStyle.Name = "cbBodyGradientStyle"
        '
        'GroupBox3
        '
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Controls.Add(Me.UcLibBackgroundColor2)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.UcLibBackgroundColor1)
        Me.GroupBox3.Controls.Add(Me.cbBodyGradientStyle)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'TabAccordion
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.txtTitle)
        Me.Controls.Add(Me.orderdownBut)
        Me.Controls.Add(Me.orderupBut)
        Me.Controls.Add(Me.fontBut)
        Me.Controls.Add(Me.sectionLBox)
        Me.Controls.Add(Me.addBtn)
        Me.Controls.Add(Me.deleteBtn)
        Me.Name = "TabAccordion"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtTitle As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents orderupBut As Button
    Friend WithEvents orderdownBut As Button
    Friend WithEvents ImageUtilList As ImageList
    Friend WithEvents sectionLBox As ListBox
    Friend WithEvents fontBut As Button
    Friend WithEvents passivestartlibcol As LMWebCreatorKernelRes10.UCLibColorCombo
    Friend WithEvents addBtn As Button
    Friend WithEvents deleteBtn As Button
    Friend WithEvents hoverstartlibcol As LMWebCreatorKernelRes10.UCLibColorCombo
    Friend WithEvents passiveGradStylecbox As ComboBox
    Friend WithEvents passiveendlibcol As LMWebCreatorKernelRes10.UCLibColorCombo
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents activeGradStylecbox As ComboBox
    Friend WithEvents activestartlibcol As LMWebCreatorKernelRes10.UCLibColorCombo
    Friend WithEvents activeendlibcol As LMWebCreatorKernelRes10.UCLibColorCombo
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents hovergradstylecbox As ComboBox
    Friend WithEvents hoverendlibcolor As LMWebCreatorKernelRes10.UCLibColorCombo
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Public WithEvents UcLibBackgroundColor1 As LMWebCreatorKernelRes10.UCLibColorCombo
    Friend WithEvents Label7 As Label
    Public WithEvents UcLibBackgroundColor2 As LMWebCreatorKernelRes10.UCLibColorCombo
    Friend WithEvents cbBodyGradientStyle As ComboBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Label8 As Label
End Class
