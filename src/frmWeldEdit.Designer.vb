Partial Class frmWeldEdit
    Inherits System.Windows.Forms.Form

    'Windows Form Designer generated code
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmWeldEdit))
        Me.tbcWeldSymbol = New System.Windows.Forms.TabControl()
        Me.tbpEdit = New System.Windows.Forms.TabPage()
        Me.lnkCAD = New System.Windows.Forms.LinkLabel()
        Me.lblHelp = New System.Windows.Forms.Label()
        Me.cboDown = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cboUp = New System.Windows.Forms.ComboBox()
        Me.btnGOST = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lstFavorite = New System.Windows.Forms.ListBox()
        Me.txtAddDown = New System.Windows.Forms.TextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.grbSymbols = New System.Windows.Forms.GroupBox()
        Me.chkAssembly = New System.Windows.Forms.CheckBox()
        Me.chkCircle = New System.Windows.Forms.CheckBox()
        Me.txtAddUp = New System.Windows.Forms.TextBox()
        Me.txtDown = New System.Windows.Forms.TextBox()
        Me.txtUp = New System.Windows.Forms.TextBox()
        Me.tbpOption = New System.Windows.Forms.TabPage()
        Me.lnkForum = New System.Windows.Forms.LinkLabel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.chkTypeArrow = New System.Windows.Forms.CheckBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblGrad = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblMM = New System.Windows.Forms.Label()
        Me.txtLineWidth = New System.Windows.Forms.TextBox()
        Me.ctmEmpty = New System.Windows.Forms.ContextMenu()
        Me.txtAlpha = New System.Windows.Forms.TextBox()
        Me.txtH = New System.Windows.Forms.TextBox()
        Me.txtG = New System.Windows.Forms.TextBox()
        Me.txtF = New System.Windows.Forms.TextBox()
        Me.txtE = New System.Windows.Forms.TextBox()
        Me.txtD = New System.Windows.Forms.TextBox()
        Me.txtC = New System.Windows.Forms.TextBox()
        Me.txtB = New System.Windows.Forms.TextBox()
        Me.txtA = New System.Windows.Forms.TextBox()
        Me.lblD = New System.Windows.Forms.Label()
        Me.lblLineWidth = New System.Windows.Forms.Label()
        Me.lblAlpha = New System.Windows.Forms.Label()
        Me.lblH = New System.Windows.Forms.Label()
        Me.lblG = New System.Windows.Forms.Label()
        Me.lblF = New System.Windows.Forms.Label()
        Me.lblE = New System.Windows.Forms.Label()
        Me.lblC = New System.Windows.Forms.Label()
        Me.lblB = New System.Windows.Forms.Label()
        Me.lblA = New System.Windows.Forms.Label()
        Me.ctmFavorite = New System.Windows.Forms.ContextMenu()
        Me.Copy = New System.Windows.Forms.MenuItem()
        Me.Sort = New System.Windows.Forms.MenuItem()
        Me.Delete = New System.Windows.Forms.MenuItem()
        Me.ctmTextBox = New System.Windows.Forms.ContextMenu()
        Me.Katet = New System.Windows.Forms.MenuItem()
        Me.NonUsil = New System.Windows.Forms.MenuItem()
        Me.Plavno = New System.Windows.Forms.MenuItem()
        Me.NonClose = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.FromBuffer = New System.Windows.Forms.MenuItem()
        Me.AddFavorite = New System.Windows.Forms.MenuItem()
        Me.tbcWeldSymbol.SuspendLayout()
        Me.tbpEdit.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.grbSymbols.SuspendLayout()
        Me.tbpOption.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbcWeldSymbol
        '
        Me.tbcWeldSymbol.Controls.Add(Me.tbpEdit)
        Me.tbcWeldSymbol.Controls.Add(Me.tbpOption)
        Me.tbcWeldSymbol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbcWeldSymbol.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.tbcWeldSymbol.Location = New System.Drawing.Point(0, 0)
        Me.tbcWeldSymbol.Name = "tbcWeldSymbol"
        Me.tbcWeldSymbol.SelectedIndex = 0
        Me.tbcWeldSymbol.Size = New System.Drawing.Size(580, 288)
        Me.tbcWeldSymbol.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.tbcWeldSymbol.TabIndex = 24
        '
        'tbpEdit
        '
        Me.tbpEdit.Controls.Add(Me.lnkCAD)
        Me.tbpEdit.Controls.Add(Me.lblHelp)
        Me.tbpEdit.Controls.Add(Me.cboDown)
        Me.tbpEdit.Controls.Add(Me.Label12)
        Me.tbpEdit.Controls.Add(Me.Label11)
        Me.tbpEdit.Controls.Add(Me.cboUp)
        Me.tbpEdit.Controls.Add(Me.btnGOST)
        Me.tbpEdit.Controls.Add(Me.cmdHelp)
        Me.tbpEdit.Controls.Add(Me.GroupBox1)
        Me.tbpEdit.Controls.Add(Me.txtAddDown)
        Me.tbpEdit.Controls.Add(Me.btnCancel)
        Me.tbpEdit.Controls.Add(Me.btnOk)
        Me.tbpEdit.Controls.Add(Me.grbSymbols)
        Me.tbpEdit.Controls.Add(Me.txtAddUp)
        Me.tbpEdit.Controls.Add(Me.txtDown)
        Me.tbpEdit.Controls.Add(Me.txtUp)
        Me.tbpEdit.Location = New System.Drawing.Point(4, 22)
        Me.tbpEdit.Name = "tbpEdit"
        Me.tbpEdit.Size = New System.Drawing.Size(572, 262)
        Me.tbpEdit.TabIndex = 0
        Me.tbpEdit.Text = "Редактирование"
        '
        'lnkCAD
        '
        Me.lnkCAD.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!)
        Me.lnkCAD.Location = New System.Drawing.Point(240, 224)
        Me.lnkCAD.Name = "lnkCAD"
        Me.lnkCAD.Size = New System.Drawing.Size(117, 28)
        Me.lnkCAD.TabIndex = 116
        Me.lnkCAD.TabStop = True
        Me.lnkCAD.Text = "www.vendor.example"
        '
        'lblHelp
        '
        Me.lblHelp.Font = New System.Drawing.Font("WeldSymbol", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblHelp.Location = New System.Drawing.Point(207, 7)
        Me.lblHelp.Name = "lblHelp"
        Me.lblHelp.Size = New System.Drawing.Size(366, 14)
        Me.lblHelp.TabIndex = 37
        Me.lblHelp.Text = "Для вставки спец. символов: правый клик на текстовом поле"
        '
        'cboDown
        '
        Me.cboDown.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.cboDown.Location = New System.Drawing.Point(493, 62)
        Me.cboDown.Name = "cboDown"
        Me.cboDown.Size = New System.Drawing.Size(74, 22)
        Me.cboDown.TabIndex = 36
        Me.cboDown.Text = "cboDown"
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.Label12.Location = New System.Drawing.Point(467, 62)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(26, 21)
        Me.Label12.TabIndex = 35
        Me.Label12.Text = "Ra"
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.Label11.Location = New System.Drawing.Point(467, 28)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(26, 21)
        Me.Label11.TabIndex = 34
        Me.Label11.Text = "Ra"
        '
        'cboUp
        '
        Me.cboUp.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.cboUp.Location = New System.Drawing.Point(493, 28)
        Me.cboUp.Name = "cboUp"
        Me.cboUp.Size = New System.Drawing.Size(74, 22)
        Me.cboUp.TabIndex = 33
        Me.cboUp.Text = "cboUp"
        '
        'btnGOST
        '
        Me.btnGOST.Location = New System.Drawing.Point(127, 222)
        Me.btnGOST.Name = "btnGOST"
        Me.btnGOST.Size = New System.Drawing.Size(100, 35)
        Me.btnGOST.TabIndex = 32
        Me.btnGOST.Text = "ГОСТ 2.312-72"
        '
        'cmdHelp
        '
        Me.cmdHelp.Location = New System.Drawing.Point(67, 222)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(33, 35)
        Me.cmdHelp.TabIndex = 31
        Me.cmdHelp.Text = "?"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lstFavorite)
        Me.GroupBox1.Location = New System.Drawing.Point(213, 90)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(354, 125)
        Me.GroupBox1.TabIndex = 30
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Избранное"
        '
        'lstFavorite
        '
        Me.lstFavorite.Font = New System.Drawing.Font("WeldSymbol", 8.0!)
        Me.lstFavorite.Location = New System.Drawing.Point(7, 14)
        Me.lstFavorite.Name = "lstFavorite"
        Me.lstFavorite.Size = New System.Drawing.Size(340, 82)
        Me.lstFavorite.TabIndex = 6
        '
        'txtAddDown
        '
        Me.txtAddDown.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.txtAddDown.Location = New System.Drawing.Point(100, 180)
        Me.txtAddDown.Name = "txtAddDown"
        Me.txtAddDown.TabIndex = 29
        Me.txtAddDown.Text = "Дополнительно нижний"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.Location = New System.Drawing.Point(480, 222)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(84, 35)
        Me.btnCancel.TabIndex = 28
        Me.btnCancel.Text = "Отмена"
        '
        'btnOk
        '
        Me.btnOk.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOk.Location = New System.Drawing.Point(368, 222)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(87, 35)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "Ok"
        '
        'grbSymbols
        '
        Me.grbSymbols.Controls.Add(Me.chkAssembly)
        Me.grbSymbols.Controls.Add(Me.chkCircle)
        Me.grbSymbols.Location = New System.Drawing.Point(7, 7)
        Me.grbSymbols.Name = "grbSymbols"
        Me.grbSymbols.Size = New System.Drawing.Size(120, 62)
        Me.grbSymbols.TabIndex = 26
        Me.grbSymbols.TabStop = False
        '
        'chkAssembly
        '
        Me.chkAssembly.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chkAssembly.Location = New System.Drawing.Point(7, 42)
        Me.chkAssembly.Name = "chkAssembly"
        Me.chkAssembly.Size = New System.Drawing.Size(93, 13)
        Me.chkAssembly.TabIndex = 1
        Me.chkAssembly.Text = "При монтаже"
        '
        'chkCircle
        '
        Me.chkCircle.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chkCircle.Location = New System.Drawing.Point(7, 14)
        Me.chkCircle.Name = "chkCircle"
        Me.chkCircle.Size = New System.Drawing.Size(106, 19)
        Me.chkCircle.TabIndex = 0
        Me.chkCircle.Text = "По зам. контуру"
        '
        'txtAddUp
        '
        Me.txtAddUp.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.txtAddUp.Location = New System.Drawing.Point(7, 83)
        Me.txtAddUp.Name = "txtAddUp"
        Me.txtAddUp.Size = New System.Drawing.Size(113, 22)
        Me.txtAddUp.TabIndex = 25
        Me.txtAddUp.Text = "Дополнительно верхний"
        '
        'txtDown
        '
        Me.txtDown.Font = New System.Drawing.Font("WeldSymbol", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.txtDown.Location = New System.Drawing.Point(207, 62)
        Me.txtDown.Name = "txtDown"
        Me.txtDown.Size = New System.Drawing.Size(253, 22)
        Me.txtDown.TabIndex = 24
        Me.txtDown.Text = "Низ"
        '
        'txtUp
        '
        Me.txtUp.Font = New System.Drawing.Font("WeldSymbol", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.txtUp.Location = New System.Drawing.Point(207, 28)
        Me.txtUp.Name = "txtUp"
        Me.txtUp.Size = New System.Drawing.Size(253, 22)
        Me.txtUp.TabIndex = 23
        Me.txtUp.Text = "Верх"
        '
        'tbpOption
        '
        Me.tbpOption.Controls.Add(Me.lnkForum)
        Me.tbpOption.Controls.Add(Me.Label10)
        Me.tbpOption.Controls.Add(Me.PictureBox2)
        Me.tbpOption.Controls.Add(Me.chkTypeArrow)
        Me.tbpOption.Controls.Add(Me.PictureBox1)
        Me.tbpOption.Controls.Add(Me.Label5)
        Me.tbpOption.Controls.Add(Me.Label1)
        Me.tbpOption.Controls.Add(Me.lblGrad)
        Me.tbpOption.Controls.Add(Me.Label8)
        Me.tbpOption.Controls.Add(Me.Label7)
        Me.tbpOption.Controls.Add(Me.Label6)
        Me.tbpOption.Controls.Add(Me.Label4)
        Me.tbpOption.Controls.Add(Me.Label3)
        Me.tbpOption.Controls.Add(Me.Label2)
        Me.tbpOption.Controls.Add(Me.lblMM)
        Me.tbpOption.Controls.Add(Me.txtLineWidth)
        Me.tbpOption.Controls.Add(Me.txtAlpha)
        Me.tbpOption.Controls.Add(Me.txtH)
        Me.tbpOption.Controls.Add(Me.txtG)
        Me.tbpOption.Controls.Add(Me.txtF)
        Me.tbpOption.Controls.Add(Me.txtE)
        Me.tbpOption.Controls.Add(Me.txtD)
        Me.tbpOption.Controls.Add(Me.txtC)
        Me.tbpOption.Controls.Add(Me.txtB)
        Me.tbpOption.Controls.Add(Me.txtA)
        Me.tbpOption.Controls.Add(Me.lblD)
        Me.tbpOption.Controls.Add(Me.lblLineWidth)
        Me.tbpOption.Controls.Add(Me.lblAlpha)
        Me.tbpOption.Controls.Add(Me.lblH)
        Me.tbpOption.Controls.Add(Me.lblG)
        Me.tbpOption.Controls.Add(Me.lblF)
        Me.tbpOption.Controls.Add(Me.lblE)
        Me.tbpOption.Controls.Add(Me.lblC)
        Me.tbpOption.Controls.Add(Me.lblB)
        Me.tbpOption.Controls.Add(Me.lblA)
        Me.tbpOption.Location = New System.Drawing.Point(4, 22)
        Me.tbpOption.Name = "tbpOption"
        Me.tbpOption.Size = New System.Drawing.Size(572, 262)
        Me.tbpOption.TabIndex = 1
        Me.tbpOption.Text = "Настройки"
        '
        'lnkForum
        '
        Me.lnkForum.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.lnkForum.Location = New System.Drawing.Point(448, 212)
        Me.lnkForum.Name = "lnkForum"
        Me.lnkForum.Size = New System.Drawing.Size(77, 21)
        Me.lnkForum.TabIndex = 118
        Me.lnkForum.TabStop = True
        Me.lnkForum.Text = "ФОРУМЕ"
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.Label10.Location = New System.Drawing.Point(436, 184)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(93, 18)
        Me.Label10.TabIndex = 117
        Me.Label10.Text = "Обсудить на"
        '
        'PictureBox2
        '
        Me.PictureBox2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(236, 180)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(180, 61)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 114
        Me.PictureBox2.TabStop = False
        '
        'chkTypeArrow
        '
        Me.chkTypeArrow.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.chkTypeArrow.Location = New System.Drawing.Point(301, 101)
        Me.chkTypeArrow.Name = "chkTypeArrow"
        Me.chkTypeArrow.Size = New System.Drawing.Size(80, 20)
        Me.chkTypeArrow.TabIndex = 113
        Me.chkTypeArrow.Text = "Зачернить"
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(208, 240)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 108
        Me.PictureBox1.TabStop = False
        '
        'Label5
        '
        Me.Label5.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.Label5.Location = New System.Drawing.Point(378, 38)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(27, 13)
        Me.Label5.TabIndex = 107
        Me.Label5.Text = "мм"
        '
        'Label1
        '
        Me.Label1.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.Label1.Location = New System.Drawing.Point(378, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(27, 14)
        Me.Label1.TabIndex = 106
        Me.Label1.Text = "мм"
        '
        'lblGrad
        '
        Me.lblGrad.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.lblGrad.Location = New System.Drawing.Point(531, 101)
        Me.lblGrad.Name = "lblGrad"
        Me.lblGrad.Size = New System.Drawing.Size(40, 13)
        Me.lblGrad.TabIndex = 105
        Me.lblGrad.Text = "град."
        '
        'Label8
        '
        Me.Label8.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.Label8.Location = New System.Drawing.Point(531, 80)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(27, 14)
        Me.Label8.TabIndex = 104
        Me.Label8.Text = "мм"
        '
        'Label7
        '
        Me.Label7.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.Label7.Location = New System.Drawing.Point(531, 38)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(27, 14)
        Me.Label7.TabIndex = 103
        Me.Label7.Text = "мм"
        '
        'Label6
        '
        Me.Label6.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.Label6.Location = New System.Drawing.Point(378, 80)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(27, 14)
        Me.Label6.TabIndex = 102
        Me.Label6.Text = "мм"
        '
        'Label4
        '
        Me.Label4.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.Label4.Location = New System.Drawing.Point(531, 59)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(27, 14)
        Me.Label4.TabIndex = 101
        Me.Label4.Text = "мм"
        '
        'Label3
        '
        Me.Label3.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.Label3.Location = New System.Drawing.Point(530, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(28, 14)
        Me.Label3.TabIndex = 100
        Me.Label3.Text = "мм"
        '
        'Label2
        '
        Me.Label2.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.Label2.Location = New System.Drawing.Point(378, 59)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(27, 14)
        Me.Label2.TabIndex = 99
        Me.Label2.Text = "мм"
        '
        'lblMM
        '
        Me.lblMM.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.lblMM.Location = New System.Drawing.Point(528, 125)
        Me.lblMM.Name = "lblMM"
        Me.lblMM.Size = New System.Drawing.Size(28, 15)
        Me.lblMM.TabIndex = 98
        Me.lblMM.Text = "мм"
        '
        'txtLineWidth
        '
        Me.txtLineWidth.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.txtLineWidth.ContextMenu = Me.ctmEmpty
        Me.txtLineWidth.Location = New System.Drawing.Point(458, 121)
        Me.txtLineWidth.Name = "txtLineWidth"
        Me.txtLineWidth.Size = New System.Drawing.Size(67, 20)
        Me.txtLineWidth.TabIndex = 97
        Me.txtLineWidth.Text = "1"
        '
        'ctmEmpty
        '
        '
        'txtAlpha
        '
        Me.txtAlpha.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.txtAlpha.ContextMenu = Me.ctmEmpty
        Me.txtAlpha.Location = New System.Drawing.Point(458, 97)
        Me.txtAlpha.Name = "txtAlpha"
        Me.txtAlpha.Size = New System.Drawing.Size(67, 20)
        Me.txtAlpha.TabIndex = 96
        Me.txtAlpha.Text = "1"
        '
        'txtH
        '
        Me.txtH.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.txtH.ContextMenu = Me.ctmEmpty
        Me.txtH.Location = New System.Drawing.Point(458, 76)
        Me.txtH.Name = "txtH"
        Me.txtH.Size = New System.Drawing.Size(67, 20)
        Me.txtH.TabIndex = 95
        Me.txtH.Text = "1"
        '
        'txtG
        '
        Me.txtG.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.txtG.ContextMenu = Me.ctmEmpty
        Me.txtG.Location = New System.Drawing.Point(458, 55)
        Me.txtG.Name = "txtG"
        Me.txtG.Size = New System.Drawing.Size(67, 20)
        Me.txtG.TabIndex = 94
        Me.txtG.Text = "1"
        '
        'txtF
        '
        Me.txtF.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.txtF.ContextMenu = Me.ctmEmpty
        Me.txtF.Location = New System.Drawing.Point(458, 35)
        Me.txtF.Name = "txtF"
        Me.txtF.Size = New System.Drawing.Size(67, 20)
        Me.txtF.TabIndex = 93
        Me.txtF.Text = "1"
        '
        'txtE
        '
        Me.txtE.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.txtE.ContextMenu = Me.ctmEmpty
        Me.txtE.Location = New System.Drawing.Point(458, 14)
        Me.txtE.Name = "txtE"
        Me.txtE.Size = New System.Drawing.Size(67, 20)
        Me.txtE.TabIndex = 92
        Me.txtE.Text = "1"
        '
        'txtD
        '
        Me.txtD.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.txtD.ContextMenu = Me.ctmEmpty
        Me.txtD.Location = New System.Drawing.Point(305, 76)
        Me.txtD.Name = "txtD"
        Me.txtD.Size = New System.Drawing.Size(66, 20)
        Me.txtD.TabIndex = 91
        Me.txtD.Text = "1"
        '
        'txtC
        '
        Me.txtC.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.txtC.ContextMenu = Me.ctmEmpty
        Me.txtC.Location = New System.Drawing.Point(305, 55)
        Me.txtC.Name = "txtC"
        Me.txtC.Size = New System.Drawing.Size(66, 20)
        Me.txtC.TabIndex = 90
        Me.txtC.Text = "1"
        '
        'txtB
        '
        Me.txtB.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.txtB.ContextMenu = Me.ctmEmpty
        Me.txtB.Location = New System.Drawing.Point(305, 35)
        Me.txtB.Name = "txtB"
        Me.txtB.Size = New System.Drawing.Size(66, 20)
        Me.txtB.TabIndex = 89
        Me.txtB.Text = "1"
        '
        'txtA
        '
        Me.txtA.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.txtA.ContextMenu = Me.ctmEmpty
        Me.txtA.Location = New System.Drawing.Point(305, 14)
        Me.txtA.Name = "txtA"
        Me.txtA.Size = New System.Drawing.Size(66, 20)
        Me.txtA.TabIndex = 88
        Me.txtA.Text = "5"
        Me.txtA.WordWrap = False
        '
        'lblD
        '
        Me.lblD.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.lblD.Location = New System.Drawing.Point(285, 76)
        Me.lblD.Name = "lblD"
        Me.lblD.Size = New System.Drawing.Size(13, 21)
        Me.lblD.TabIndex = 87
        Me.lblD.Text = "d"
        '
        'lblLineWidth
        '
        Me.lblLineWidth.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.lblLineWidth.Location = New System.Drawing.Point(361, 125)
        Me.lblLineWidth.Name = "lblLineWidth"
        Me.lblLineWidth.Size = New System.Drawing.Size(94, 14)
        Me.lblLineWidth.TabIndex = 86
        Me.lblLineWidth.Text = "Толщина линий"
        '
        'lblAlpha
        '
        Me.lblAlpha.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.lblAlpha.Location = New System.Drawing.Point(415, 101)
        Me.lblAlpha.Name = "lblAlpha"
        Me.lblAlpha.Size = New System.Drawing.Size(40, 13)
        Me.lblAlpha.TabIndex = 85
        Me.lblAlpha.Text = "Alpha"
        '
        'lblH
        '
        Me.lblH.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.lblH.Location = New System.Drawing.Point(441, 76)
        Me.lblH.Name = "lblH"
        Me.lblH.Size = New System.Drawing.Size(14, 21)
        Me.lblH.TabIndex = 84
        Me.lblH.Text = "h"
        '
        'lblG
        '
        Me.lblG.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.lblG.Location = New System.Drawing.Point(441, 55)
        Me.lblG.Name = "lblG"
        Me.lblG.Size = New System.Drawing.Size(14, 21)
        Me.lblG.TabIndex = 83
        Me.lblG.Text = "g"
        '
        'lblF
        '
        Me.lblF.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.lblF.Location = New System.Drawing.Point(445, 35)
        Me.lblF.Name = "lblF"
        Me.lblF.Size = New System.Drawing.Size(13, 20)
        Me.lblF.TabIndex = 82
        Me.lblF.Text = "f"
        '
        'lblE
        '
        Me.lblE.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.lblE.Location = New System.Drawing.Point(441, 16)
        Me.lblE.Name = "lblE"
        Me.lblE.Size = New System.Drawing.Size(17, 21)
        Me.lblE.TabIndex = 81
        Me.lblE.Text = "e"
        '
        'lblC
        '
        Me.lblC.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.lblC.Location = New System.Drawing.Point(285, 55)
        Me.lblC.Name = "lblC"
        Me.lblC.Size = New System.Drawing.Size(13, 21)
        Me.lblC.TabIndex = 80
        Me.lblC.Text = "c"
        '
        'lblB
        '
        Me.lblB.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.lblB.Location = New System.Drawing.Point(285, 35)
        Me.lblB.Name = "lblB"
        Me.lblB.Size = New System.Drawing.Size(13, 20)
        Me.lblB.TabIndex = 79
        Me.lblB.Text = "b"
        '
        'lblA
        '
        Me.lblA.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.lblA.Location = New System.Drawing.Point(285, 14)
        Me.lblA.Name = "lblA"
        Me.lblA.Size = New System.Drawing.Size(13, 22)
        Me.lblA.TabIndex = 78
        Me.lblA.Text = "a"
        '
        'ctmFavorite
        '
        Me.ctmFavorite.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Copy, Me.Sort, Me.Delete})
        '
        'Copy
        '
        Me.Copy.Index = 0
        Me.Copy.Text = "Копировать"
        '
        'Sort
        '
        Me.Sort.Index = 1
        Me.Sort.Text = "Сортировать"
        '
        'Delete
        '
        Me.Delete.Index = 2
        Me.Delete.Text = "Удалить"
        '
        'ctmTextBox
        '
        Me.ctmTextBox.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Katet, Me.NonUsil, Me.Plavno, Me.NonClose, Me.MenuItem6, Me.FromBuffer, Me.AddFavorite})
        '
        'Katet
        '
        Me.Katet.Index = 0
        Me.Katet.Text = "Катет"
        '
        'NonUsil
        '
        Me.NonUsil.Index = 1
        Me.NonUsil.Text = "Усил. снять"
        '
        'Plavno
        '
        Me.Plavno.Index = 2
        Me.Plavno.Text = "Плавный"
        '
        'NonClose
        '
        Me.NonClose.Index = 3
        Me.NonClose.Text = "Не замкнт."
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 4
        Me.MenuItem6.Text = "-"
        '
        'FromBuffer
        '
        Me.FromBuffer.Index = 5
        Me.FromBuffer.Text = "Вставить"
        '
        'AddFavorite
        '
        Me.AddFavorite.Index = 6
        Me.AddFavorite.Text = "В избр."
        '
        'frmWeldEdit
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(580, 288)
        Me.Controls.Add(Me.tbcWeldSymbol)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(1000, 700)
        Me.MinimumSize = New System.Drawing.Size(10, 10)
        Me.Name = "frmWeldEdit"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Создание сварной стрелки"
        Me.tbcWeldSymbol.ResumeLayout(False)
        Me.tbpEdit.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.grbSymbols.ResumeLayout(False)
        Me.tbpOption.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblA As System.Windows.Forms.Label
    Friend WithEvents lblB As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblC As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents tbcWeldSymbol As System.Windows.Forms.TabControl
    Friend WithEvents lblE As System.Windows.Forms.Label
    Friend WithEvents tbpEdit As System.Windows.Forms.TabPage
    Friend WithEvents lblF As System.Windows.Forms.Label
    Friend WithEvents chkCircle As System.Windows.Forms.CheckBox
    Friend WithEvents lblG As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblH As System.Windows.Forms.Label
    Friend WithEvents chkTypeArrow As System.Windows.Forms.CheckBox
    Friend WithEvents lblAlpha As System.Windows.Forms.Label
    Friend WithEvents lblLineWidth As System.Windows.Forms.Label
    Friend WithEvents lblD As System.Windows.Forms.Label
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents txtA As System.Windows.Forms.TextBox
    Friend WithEvents btnGOST As System.Windows.Forms.Button
    Friend WithEvents lstFavorite As System.Windows.Forms.ListBox
    Friend WithEvents txtB As System.Windows.Forms.TextBox
    Friend WithEvents ctmFavorite As System.Windows.Forms.ContextMenu
    Friend WithEvents Copy As System.Windows.Forms.MenuItem
    Friend WithEvents Sort As System.Windows.Forms.MenuItem
    Friend WithEvents txtC As System.Windows.Forms.TextBox
    Friend WithEvents Delete As System.Windows.Forms.MenuItem
    Friend WithEvents ctmEmpty As System.Windows.Forms.ContextMenu
    Friend WithEvents ctmTextBox As System.Windows.Forms.ContextMenu
    Friend WithEvents txtD As System.Windows.Forms.TextBox
    Friend WithEvents Katet As System.Windows.Forms.MenuItem
    Friend WithEvents NonUsil As System.Windows.Forms.MenuItem
    Friend WithEvents txtE As System.Windows.Forms.TextBox
    Friend WithEvents Plavno As System.Windows.Forms.MenuItem
    Friend WithEvents txtF As System.Windows.Forms.TextBox
    Friend WithEvents txtG As System.Windows.Forms.TextBox
    Friend WithEvents NonClose As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents FromBuffer As System.Windows.Forms.MenuItem
    Friend WithEvents txtH As System.Windows.Forms.TextBox
    Friend WithEvents tbpOption As System.Windows.Forms.TabPage
    Friend WithEvents AddFavorite As System.Windows.Forms.MenuItem
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents txtAlpha As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lnkForum As System.Windows.Forms.LinkLabel
    Friend WithEvents cboUp As System.Windows.Forms.ComboBox
    Friend WithEvents txtLineWidth As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cboDown As System.Windows.Forms.ComboBox
    Friend WithEvents lblMM As System.Windows.Forms.Label
    Friend WithEvents lnkCAD As System.Windows.Forms.LinkLabel
    Friend WithEvents lblHelp As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtAddDown As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents grbSymbols As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents chkAssembly As System.Windows.Forms.CheckBox
    Friend WithEvents txtAddUp As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtDown As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtUp As System.Windows.Forms.TextBox
    Friend WithEvents lblGrad As System.Windows.Forms.Label
End Class
