Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuNew = New System.Windows.Forms.MenuItem
        Me.mnuOpen = New System.Windows.Forms.MenuItem
        Me.mnuSave = New System.Windows.Forms.MenuItem
        Me.mnuSaveAs = New System.Windows.Forms.MenuItem
        Me.mnuFileBar1 = New System.Windows.Forms.MenuItem
        Me.mnuImport = New System.Windows.Forms.MenuItem
        Me.mnuFileBar2 = New System.Windows.Forms.MenuItem
        Me.mnuBmp = New System.Windows.Forms.MenuItem
        Me.mnuEps = New System.Windows.Forms.MenuItem
        Me.mnuTex = New System.Windows.Forms.MenuItem
        Me.mnuFileBar3 = New System.Windows.Forms.MenuItem
        Me.mnuExit = New System.Windows.Forms.MenuItem
        Me.mnuEdit = New System.Windows.Forms.MenuItem
        Me.mnuUndo = New System.Windows.Forms.MenuItem
        Me.mnuRedo = New System.Windows.Forms.MenuItem
        Me.mnuEditBar1 = New System.Windows.Forms.MenuItem
        Me.mnuCut = New System.Windows.Forms.MenuItem
        Me.mnuCopy = New System.Windows.Forms.MenuItem
        Me.mnuPaste = New System.Windows.Forms.MenuItem
        Me.mnuEditBar2 = New System.Windows.Forms.MenuItem
        Me.mnuDelete = New System.Windows.Forms.MenuItem
        Me.mnuDeletePnt = New System.Windows.Forms.MenuItem
        Me.mnuEditBar3 = New System.Windows.Forms.MenuItem
        Me.mnuAll = New System.Windows.Forms.MenuItem
        Me.mnuAllPnt = New System.Windows.Forms.MenuItem
        Me.mnuEditBar4 = New System.Windows.Forms.MenuItem
        Me.mnuMode = New System.Windows.Forms.MenuItem
        Me.mnuModeArea = New System.Windows.Forms.MenuItem
        Me.mnuModeLine = New System.Windows.Forms.MenuItem
        Me.mnuModeRectangle = New System.Windows.Forms.MenuItem
        Me.mnuModeEllipse = New System.Windows.Forms.MenuItem
        Me.mnuModeWord = New System.Windows.Forms.MenuItem
        Me.mnuModeFunc = New System.Windows.Forms.MenuItem
        Me.mnuObject = New System.Windows.Forms.MenuItem
        Me.mnuGroup = New System.Windows.Forms.MenuItem
        Me.mnuGroupN = New System.Windows.Forms.MenuItem
        Me.mnuGroupR = New System.Windows.Forms.MenuItem
        Me.mnuOrder = New System.Windows.Forms.MenuItem
        Me.mnuOrderFront = New System.Windows.Forms.MenuItem
        Me.mnuOrderBack = New System.Windows.Forms.MenuItem
        Me.mnuStatic = New System.Windows.Forms.MenuItem
        Me.mnuStaticN = New System.Windows.Forms.MenuItem
        Me.mnuStaticA = New System.Windows.Forms.MenuItem
        Me.mnuStaticU = New System.Windows.Forms.MenuItem
        Me.mnuStaticE = New System.Windows.Forms.MenuItem
        Me.mnuObjectBar2 = New System.Windows.Forms.MenuItem
        Me.mnuConnectPnt = New System.Windows.Forms.MenuItem
        Me.mnuSlicePnt = New System.Windows.Forms.MenuItem
        Me.mnuToLine = New System.Windows.Forms.MenuItem
        Me.mnuTool = New System.Windows.Forms.MenuItem
        Me.mnuParts = New System.Windows.Forms.MenuItem
        Me.mnuFig = New System.Windows.Forms.MenuItem
        Me.mnuPnt = New System.Windows.Forms.MenuItem
        Me.mnuToolBar1 = New System.Windows.Forms.MenuItem
        Me.mnuExtAll = New System.Windows.Forms.MenuItem
        Me.mnuExtFig = New System.Windows.Forms.MenuItem
        Me.mnuToolBar2 = New System.Windows.Forms.MenuItem
        Me.mnuEnvironment = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuHelpFile = New System.Windows.Forms.MenuItem
        Me.mnuHelpBar1 = New System.Windows.Forms.MenuItem
        Me.mnuVersion = New System.Windows.Forms.MenuItem
        Me.pnlToolBar = New System.Windows.Forms.Panel
        Me.btnBmp = New System.Windows.Forms.Button
        Me.btnTex = New System.Windows.Forms.Button
        Me.btnEps = New System.Windows.Forms.Button
        Me.btnImport = New System.Windows.Forms.Button
        Me.radModeFunc = New System.Windows.Forms.RadioButton
        Me.btnPaste = New System.Windows.Forms.Button
        Me.btnCopy = New System.Windows.Forms.Button
        Me.btnCut = New System.Windows.Forms.Button
        Me.radModeWord = New System.Windows.Forms.RadioButton
        Me.radModeEllipse = New System.Windows.Forms.RadioButton
        Me.radModeRectangle = New System.Windows.Forms.RadioButton
        Me.radModeLine = New System.Windows.Forms.RadioButton
        Me.radModeArea = New System.Windows.Forms.RadioButton
        Me.btnRedo = New System.Windows.Forms.Button
        Me.btnUndo = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnOpen = New System.Windows.Forms.Button
        Me.btnNew = New System.Windows.Forms.Button
        Me.pnlStatus = New System.Windows.Forms.Panel
        Me.lblZoom = New System.Windows.Forms.Label
        Me.cboZoom = New System.Windows.Forms.ComboBox
        Me.lblStatus = New System.Windows.Forms.Label
        Me.txtGridWidth = New System.Windows.Forms.TextBox
        Me.cheGridFit = New System.Windows.Forms.CheckBox
        Me.cheGridShow = New System.Windows.Forms.CheckBox
        Me.lblGrid = New System.Windows.Forms.Label
        Me.lblCrd = New System.Windows.Forms.Label
        Me.pnlBack = New System.Windows.Forms.Panel
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.pctMain = New System.Windows.Forms.PictureBox
        Me.pnlVScroll = New System.Windows.Forms.Panel
        Me.vscrMain = New System.Windows.Forms.VScrollBar
        Me.pnlHScroll = New System.Windows.Forms.Panel
        Me.hscrMain = New System.Windows.Forms.HScrollBar
        Me.pnlScrollSpace = New System.Windows.Forms.Panel
        Me.ttpMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmnuMain = New System.Windows.Forms.ContextMenu
        Me.cmnuCut = New System.Windows.Forms.MenuItem
        Me.cmnuCopy = New System.Windows.Forms.MenuItem
        Me.cmnuPaste = New System.Windows.Forms.MenuItem
        Me.cmnuDelete = New System.Windows.Forms.MenuItem
        Me.cmnuDeletePnt = New System.Windows.Forms.MenuItem
        Me.cmnuAll = New System.Windows.Forms.MenuItem
        Me.cmnuAllPnt = New System.Windows.Forms.MenuItem
        Me.cmnuShortCutBar1 = New System.Windows.Forms.MenuItem
        Me.cmnuGroup = New System.Windows.Forms.MenuItem
        Me.cmnuGroupN = New System.Windows.Forms.MenuItem
        Me.cmnuGroupR = New System.Windows.Forms.MenuItem
        Me.cmnuOrder = New System.Windows.Forms.MenuItem
        Me.cmnuOrderFront = New System.Windows.Forms.MenuItem
        Me.cmnuOrderBack = New System.Windows.Forms.MenuItem
        Me.cmnuStatic = New System.Windows.Forms.MenuItem
        Me.cmnuStaticN = New System.Windows.Forms.MenuItem
        Me.cmnuStaticA = New System.Windows.Forms.MenuItem
        Me.cmnuStaticU = New System.Windows.Forms.MenuItem
        Me.cmnuStaticE = New System.Windows.Forms.MenuItem
        Me.cmnuShortCutBar2 = New System.Windows.Forms.MenuItem
        Me.cmnuExtFig = New System.Windows.Forms.MenuItem
        Me.cmnuShortCutBar3 = New System.Windows.Forms.MenuItem
        Me.cmnuFig = New System.Windows.Forms.MenuItem
        Me.cmnuPnt = New System.Windows.Forms.MenuItem
        Me.pnlToolBar.SuspendLayout()
        Me.pnlStatus.SuspendLayout()
        Me.pnlBack.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.pnlVScroll.SuspendLayout()
        Me.pnlHScroll.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuEdit, Me.mnuObject, Me.mnuTool, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuNew, Me.mnuOpen, Me.mnuSave, Me.mnuSaveAs, Me.mnuFileBar1, Me.mnuImport, Me.mnuFileBar2, Me.mnuBmp, Me.mnuEps, Me.mnuTex, Me.mnuFileBar3, Me.mnuExit})
        Me.mnuFile.Text = "ファイル(&F)"
        '
        'mnuNew
        '
        Me.mnuNew.Index = 0
        Me.mnuNew.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.mnuNew.Text = "新規作成(&N)"
        '
        'mnuOpen
        '
        Me.mnuOpen.Index = 1
        Me.mnuOpen.Shortcut = System.Windows.Forms.Shortcut.CtrlL
        Me.mnuOpen.Text = "開く(&O)..."
        '
        'mnuSave
        '
        Me.mnuSave.Index = 2
        Me.mnuSave.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.mnuSave.Text = "上書き保存(&S)"
        '
        'mnuSaveAs
        '
        Me.mnuSaveAs.Index = 3
        Me.mnuSaveAs.Text = "名前を付けて保存(&A)..."
        '
        'mnuFileBar1
        '
        Me.mnuFileBar1.Index = 4
        Me.mnuFileBar1.Text = "-"
        '
        'mnuImport
        '
        Me.mnuImport.Index = 5
        Me.mnuImport.Shortcut = System.Windows.Forms.Shortcut.CtrlI
        Me.mnuImport.Text = "ファイルを取り込む(&I)..."
        '
        'mnuFileBar2
        '
        Me.mnuFileBar2.Index = 6
        Me.mnuFileBar2.Text = "-"
        '
        'mnuBmp
        '
        Me.mnuBmp.Index = 7
        Me.mnuBmp.Shortcut = System.Windows.Forms.Shortcut.CtrlB
        Me.mnuBmp.Text = "画像ファイル出力(&B)..."
        '
        'mnuEps
        '
        Me.mnuEps.Index = 8
        Me.mnuEps.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.mnuEps.Text = "eps形式で出力(&E)..."
        '
        'mnuTex
        '
        Me.mnuTex.Index = 9
        Me.mnuTex.Shortcut = System.Windows.Forms.Shortcut.CtrlT
        Me.mnuTex.Text = "tex形式で出力(&T)..."
        '
        'mnuFileBar3
        '
        Me.mnuFileBar3.Index = 10
        Me.mnuFileBar3.Text = "-"
        '
        'mnuExit
        '
        Me.mnuExit.Index = 11
        Me.mnuExit.Text = "終了(&X)"
        '
        'mnuEdit
        '
        Me.mnuEdit.Index = 1
        Me.mnuEdit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuUndo, Me.mnuRedo, Me.mnuEditBar1, Me.mnuCut, Me.mnuCopy, Me.mnuPaste, Me.mnuEditBar2, Me.mnuDelete, Me.mnuDeletePnt, Me.mnuEditBar3, Me.mnuAll, Me.mnuAllPnt, Me.mnuEditBar4, Me.mnuMode})
        Me.mnuEdit.Text = "編集(&E)"
        '
        'mnuUndo
        '
        Me.mnuUndo.Index = 0
        Me.mnuUndo.Shortcut = System.Windows.Forms.Shortcut.CtrlZ
        Me.mnuUndo.Text = "元に戻す(&U)"
        '
        'mnuRedo
        '
        Me.mnuRedo.Index = 1
        Me.mnuRedo.Shortcut = System.Windows.Forms.Shortcut.CtrlY
        Me.mnuRedo.Text = "やり直し(&R)"
        '
        'mnuEditBar1
        '
        Me.mnuEditBar1.Index = 2
        Me.mnuEditBar1.Text = "-"
        '
        'mnuCut
        '
        Me.mnuCut.Index = 3
        Me.mnuCut.Shortcut = System.Windows.Forms.Shortcut.CtrlX
        Me.mnuCut.Text = "切り取り(&T)"
        '
        'mnuCopy
        '
        Me.mnuCopy.Index = 4
        Me.mnuCopy.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        Me.mnuCopy.Text = "コピー(&C)"
        '
        'mnuPaste
        '
        Me.mnuPaste.Index = 5
        Me.mnuPaste.Shortcut = System.Windows.Forms.Shortcut.CtrlV
        Me.mnuPaste.Text = "貼り付け(&P)"
        '
        'mnuEditBar2
        '
        Me.mnuEditBar2.Index = 6
        Me.mnuEditBar2.Text = "-"
        '
        'mnuDelete
        '
        Me.mnuDelete.Index = 7
        Me.mnuDelete.Shortcut = System.Windows.Forms.Shortcut.Del
        Me.mnuDelete.Text = "削除(D)"
        '
        'mnuDeletePnt
        '
        Me.mnuDeletePnt.Index = 8
        Me.mnuDeletePnt.Shortcut = System.Windows.Forms.Shortcut.ShiftDel
        Me.mnuDeletePnt.Text = "点を削除(&N)"
        '
        'mnuEditBar3
        '
        Me.mnuEditBar3.Index = 9
        Me.mnuEditBar3.Text = "-"
        '
        'mnuAll
        '
        Me.mnuAll.Index = 10
        Me.mnuAll.Shortcut = System.Windows.Forms.Shortcut.CtrlA
        Me.mnuAll.Text = "全て選択(&A)"
        '
        'mnuAllPnt
        '
        Me.mnuAllPnt.Index = 11
        Me.mnuAllPnt.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftA
        Me.mnuAllPnt.Text = "点を全て選択(&I)"
        '
        'mnuEditBar4
        '
        Me.mnuEditBar4.Index = 12
        Me.mnuEditBar4.Text = "-"
        '
        'mnuMode
        '
        Me.mnuMode.Index = 13
        Me.mnuMode.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuModeArea, Me.mnuModeLine, Me.mnuModeRectangle, Me.mnuModeEllipse, Me.mnuModeWord, Me.mnuModeFunc})
        Me.mnuMode.Text = "編集モード(&M)"
        '
        'mnuModeArea
        '
        Me.mnuModeArea.Checked = True
        Me.mnuModeArea.Index = 0
        Me.mnuModeArea.Text = "選択モード(&S)"
        '
        'mnuModeLine
        '
        Me.mnuModeLine.Index = 1
        Me.mnuModeLine.Text = "線モード(&L)"
        '
        'mnuModeRectangle
        '
        Me.mnuModeRectangle.Index = 2
        Me.mnuModeRectangle.Text = "長方形モード(B)"
        '
        'mnuModeEllipse
        '
        Me.mnuModeEllipse.Index = 3
        Me.mnuModeEllipse.Text = "楕円モード(E)"
        '
        'mnuModeWord
        '
        Me.mnuModeWord.Index = 4
        Me.mnuModeWord.Text = "文字モード(W)"
        '
        'mnuModeFunc
        '
        Me.mnuModeFunc.Index = 5
        Me.mnuModeFunc.Text = "グラフモード(&F)"
        '
        'mnuObject
        '
        Me.mnuObject.Index = 2
        Me.mnuObject.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuGroup, Me.mnuOrder, Me.mnuStatic, Me.mnuObjectBar2, Me.mnuConnectPnt, Me.mnuSlicePnt, Me.mnuToLine})
        Me.mnuObject.Text = "図形(&O)"
        '
        'mnuGroup
        '
        Me.mnuGroup.Index = 0
        Me.mnuGroup.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuGroupN, Me.mnuGroupR})
        Me.mnuGroup.Text = "グループ(&G)"
        '
        'mnuGroupN
        '
        Me.mnuGroupN.Index = 0
        Me.mnuGroupN.Text = "グループ化(&G)"
        '
        'mnuGroupR
        '
        Me.mnuGroupR.Index = 1
        Me.mnuGroupR.Text = "グループ解除(&U)"
        '
        'mnuOrder
        '
        Me.mnuOrder.Index = 1
        Me.mnuOrder.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuOrderFront, Me.mnuOrderBack})
        Me.mnuOrder.Text = "順序(&O)"
        '
        'mnuOrderFront
        '
        Me.mnuOrderFront.Index = 0
        Me.mnuOrderFront.Text = "最前面へ移動(&F)"
        '
        'mnuOrderBack
        '
        Me.mnuOrderBack.Index = 1
        Me.mnuOrderBack.Text = "最背面へ移動(&B)"
        '
        'mnuStatic
        '
        Me.mnuStatic.Index = 2
        Me.mnuStatic.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuStaticN, Me.mnuStaticA, Me.mnuStaticU, Me.mnuStaticE})
        Me.mnuStatic.Text = "固定(&B)"
        '
        'mnuStaticN
        '
        Me.mnuStaticN.Index = 0
        Me.mnuStaticN.Text = "図形を固定(&S)"
        '
        'mnuStaticA
        '
        Me.mnuStaticA.Index = 1
        Me.mnuStaticA.Text = "図形を全て固定(&A)"
        '
        'mnuStaticU
        '
        Me.mnuStaticU.Index = 2
        Me.mnuStaticU.Text = "図形を全て固定解除(&U)"
        '
        'mnuStaticE
        '
        Me.mnuStaticE.Index = 3
        Me.mnuStaticE.Text = "固定・非固定入れ替え(&E)"
        '
        'mnuObjectBar2
        '
        Me.mnuObjectBar2.Index = 3
        Me.mnuObjectBar2.Text = "-"
        '
        'mnuConnectPnt
        '
        Me.mnuConnectPnt.Index = 4
        Me.mnuConnectPnt.Text = "線図形を点で連結(&C)"
        '
        'mnuSlicePnt
        '
        Me.mnuSlicePnt.Index = 5
        Me.mnuSlicePnt.Text = "線図形を点で分断(S)"
        '
        'mnuToLine
        '
        Me.mnuToLine.Index = 6
        Me.mnuToLine.Text = "図形の線図形化(&L)"
        '
        'mnuTool
        '
        Me.mnuTool.Index = 3
        Me.mnuTool.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuParts, Me.mnuFig, Me.mnuPnt, Me.mnuToolBar1, Me.mnuExtAll, Me.mnuExtFig, Me.mnuToolBar2, Me.mnuEnvironment})
        Me.mnuTool.Text = "ツール(&T)"
        '
        'mnuParts
        '
        Me.mnuParts.Index = 0
        Me.mnuParts.Shortcut = System.Windows.Forms.Shortcut.CtrlP
        Me.mnuParts.Text = "サイズ設定(&S)..."
        '
        'mnuFig
        '
        Me.mnuFig.Index = 1
        Me.mnuFig.Shortcut = System.Windows.Forms.Shortcut.CtrlF
        Me.mnuFig.Text = "図形設定(&F)..."
        '
        'mnuPnt
        '
        Me.mnuPnt.Index = 2
        Me.mnuPnt.Text = "点の設定(&Q)..."
        '
        'mnuToolBar1
        '
        Me.mnuToolBar1.Index = 3
        Me.mnuToolBar1.Text = "-"
        '
        'mnuExtAll
        '
        Me.mnuExtAll.Index = 4
        Me.mnuExtAll.Text = "全体の変形(&A)..."
        '
        'mnuExtFig
        '
        Me.mnuExtFig.Index = 5
        Me.mnuExtFig.Shortcut = System.Windows.Forms.Shortcut.CtrlR
        Me.mnuExtFig.Text = "図形の変形(&E)..."
        '
        'mnuToolBar2
        '
        Me.mnuToolBar2.Index = 6
        Me.mnuToolBar2.Text = "-"
        '
        'mnuEnvironment
        '
        Me.mnuEnvironment.Index = 7
        Me.mnuEnvironment.Shortcut = System.Windows.Forms.Shortcut.CtrlE
        Me.mnuEnvironment.Text = "環境設定(&C)..."
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 4
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHelpFile, Me.mnuHelpBar1, Me.mnuVersion})
        Me.mnuHelp.Text = "ヘルプ(&H)"
        '
        'mnuHelpFile
        '
        Me.mnuHelpFile.Index = 0
        Me.mnuHelpFile.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.mnuHelpFile.Text = "ヘルプを開く(&H)..."
        '
        'mnuHelpBar1
        '
        Me.mnuHelpBar1.Index = 1
        Me.mnuHelpBar1.Text = "-"
        '
        'mnuVersion
        '
        Me.mnuVersion.Index = 2
        Me.mnuVersion.Text = "バージョン情報(&A)..."
        '
        'pnlToolBar
        '
        Me.pnlToolBar.BackColor = System.Drawing.Color.DarkGray
        Me.pnlToolBar.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnBmp, Me.btnTex, Me.btnEps, Me.btnImport, Me.radModeFunc, Me.btnPaste, Me.btnCopy, Me.btnCut, Me.radModeWord, Me.radModeEllipse, Me.radModeRectangle, Me.radModeLine, Me.radModeArea, Me.btnRedo, Me.btnUndo, Me.btnSave, Me.btnOpen, Me.btnNew})
        Me.pnlToolBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlToolBar.Name = "pnlToolBar"
        Me.pnlToolBar.Size = New System.Drawing.Size(480, 24)
        Me.pnlToolBar.TabIndex = 0
        '
        'btnBmp
        '
        Me.btnBmp.BackColor = System.Drawing.Color.Gainsboro
        Me.btnBmp.Image = CType(resources.GetObject("btnBmp.Image"), System.Drawing.Bitmap)
        Me.btnBmp.Location = New System.Drawing.Point(112, 0)
        Me.btnBmp.Name = "btnBmp"
        Me.btnBmp.Size = New System.Drawing.Size(24, 24)
        Me.btnBmp.TabIndex = 4
        Me.ttpMain.SetToolTip(Me.btnBmp, "画像出力")
        '
        'btnTex
        '
        Me.btnTex.BackColor = System.Drawing.Color.Gainsboro
        Me.btnTex.Image = CType(resources.GetObject("btnTex.Image"), System.Drawing.Bitmap)
        Me.btnTex.Location = New System.Drawing.Point(160, 0)
        Me.btnTex.Name = "btnTex"
        Me.btnTex.Size = New System.Drawing.Size(24, 24)
        Me.btnTex.TabIndex = 6
        Me.ttpMain.SetToolTip(Me.btnTex, "TEX出力")
        '
        'btnEps
        '
        Me.btnEps.BackColor = System.Drawing.Color.Gainsboro
        Me.btnEps.Image = CType(resources.GetObject("btnEps.Image"), System.Drawing.Bitmap)
        Me.btnEps.Location = New System.Drawing.Point(136, 0)
        Me.btnEps.Name = "btnEps"
        Me.btnEps.Size = New System.Drawing.Size(24, 24)
        Me.btnEps.TabIndex = 5
        Me.ttpMain.SetToolTip(Me.btnEps, "EPS出力")
        '
        'btnImport
        '
        Me.btnImport.BackColor = System.Drawing.Color.Gainsboro
        Me.btnImport.Image = CType(resources.GetObject("btnImport.Image"), System.Drawing.Bitmap)
        Me.btnImport.Location = New System.Drawing.Point(80, 0)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(24, 24)
        Me.btnImport.TabIndex = 3
        Me.ttpMain.SetToolTip(Me.btnImport, "ファイル取り込み")
        '
        'radModeFunc
        '
        Me.radModeFunc.Appearance = System.Windows.Forms.Appearance.Button
        Me.radModeFunc.BackColor = System.Drawing.Color.Gainsboro
        Me.radModeFunc.Image = CType(resources.GetObject("radModeFunc.Image"), System.Drawing.Bitmap)
        Me.radModeFunc.Location = New System.Drawing.Point(448, 0)
        Me.radModeFunc.Name = "radModeFunc"
        Me.radModeFunc.Size = New System.Drawing.Size(24, 24)
        Me.radModeFunc.TabIndex = 17
        Me.ttpMain.SetToolTip(Me.radModeFunc, "グラフモード")
        '
        'btnPaste
        '
        Me.btnPaste.BackColor = System.Drawing.Color.Gainsboro
        Me.btnPaste.Image = CType(resources.GetObject("btnPaste.Image"), System.Drawing.Bitmap)
        Me.btnPaste.Location = New System.Drawing.Point(240, 0)
        Me.btnPaste.Name = "btnPaste"
        Me.btnPaste.Size = New System.Drawing.Size(24, 24)
        Me.btnPaste.TabIndex = 9
        Me.ttpMain.SetToolTip(Me.btnPaste, "貼り付け")
        '
        'btnCopy
        '
        Me.btnCopy.BackColor = System.Drawing.Color.Gainsboro
        Me.btnCopy.Image = CType(resources.GetObject("btnCopy.Image"), System.Drawing.Bitmap)
        Me.btnCopy.Location = New System.Drawing.Point(216, 0)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(24, 24)
        Me.btnCopy.TabIndex = 8
        Me.ttpMain.SetToolTip(Me.btnCopy, "コピー")
        '
        'btnCut
        '
        Me.btnCut.BackColor = System.Drawing.Color.Gainsboro
        Me.btnCut.Image = CType(resources.GetObject("btnCut.Image"), System.Drawing.Bitmap)
        Me.btnCut.Location = New System.Drawing.Point(192, 0)
        Me.btnCut.Name = "btnCut"
        Me.btnCut.Size = New System.Drawing.Size(24, 24)
        Me.btnCut.TabIndex = 7
        Me.ttpMain.SetToolTip(Me.btnCut, "切り取り")
        '
        'radModeWord
        '
        Me.radModeWord.Appearance = System.Windows.Forms.Appearance.Button
        Me.radModeWord.BackColor = System.Drawing.Color.Gainsboro
        Me.radModeWord.Image = CType(resources.GetObject("radModeWord.Image"), System.Drawing.Bitmap)
        Me.radModeWord.Location = New System.Drawing.Point(424, 0)
        Me.radModeWord.Name = "radModeWord"
        Me.radModeWord.Size = New System.Drawing.Size(24, 24)
        Me.radModeWord.TabIndex = 16
        Me.ttpMain.SetToolTip(Me.radModeWord, "文字モード")
        '
        'radModeEllipse
        '
        Me.radModeEllipse.Appearance = System.Windows.Forms.Appearance.Button
        Me.radModeEllipse.BackColor = System.Drawing.Color.Gainsboro
        Me.radModeEllipse.Image = CType(resources.GetObject("radModeEllipse.Image"), System.Drawing.Bitmap)
        Me.radModeEllipse.Location = New System.Drawing.Point(400, 0)
        Me.radModeEllipse.Name = "radModeEllipse"
        Me.radModeEllipse.Size = New System.Drawing.Size(24, 24)
        Me.radModeEllipse.TabIndex = 15
        Me.ttpMain.SetToolTip(Me.radModeEllipse, "楕円モード")
        '
        'radModeRectangle
        '
        Me.radModeRectangle.Appearance = System.Windows.Forms.Appearance.Button
        Me.radModeRectangle.BackColor = System.Drawing.Color.Gainsboro
        Me.radModeRectangle.Image = CType(resources.GetObject("radModeRectangle.Image"), System.Drawing.Bitmap)
        Me.radModeRectangle.Location = New System.Drawing.Point(376, 0)
        Me.radModeRectangle.Name = "radModeRectangle"
        Me.radModeRectangle.Size = New System.Drawing.Size(24, 24)
        Me.radModeRectangle.TabIndex = 14
        Me.ttpMain.SetToolTip(Me.radModeRectangle, "長方形モード")
        '
        'radModeLine
        '
        Me.radModeLine.Appearance = System.Windows.Forms.Appearance.Button
        Me.radModeLine.BackColor = System.Drawing.Color.Gainsboro
        Me.radModeLine.Image = CType(resources.GetObject("radModeLine.Image"), System.Drawing.Bitmap)
        Me.radModeLine.Location = New System.Drawing.Point(352, 0)
        Me.radModeLine.Name = "radModeLine"
        Me.radModeLine.Size = New System.Drawing.Size(24, 24)
        Me.radModeLine.TabIndex = 13
        Me.ttpMain.SetToolTip(Me.radModeLine, "線モード")
        '
        'radModeArea
        '
        Me.radModeArea.Appearance = System.Windows.Forms.Appearance.Button
        Me.radModeArea.BackColor = System.Drawing.Color.Gainsboro
        Me.radModeArea.Checked = True
        Me.radModeArea.Image = CType(resources.GetObject("radModeArea.Image"), System.Drawing.Bitmap)
        Me.radModeArea.Location = New System.Drawing.Point(328, 0)
        Me.radModeArea.Name = "radModeArea"
        Me.radModeArea.Size = New System.Drawing.Size(24, 24)
        Me.radModeArea.TabIndex = 12
        Me.radModeArea.TabStop = True
        Me.ttpMain.SetToolTip(Me.radModeArea, "選択モード")
        '
        'btnRedo
        '
        Me.btnRedo.BackColor = System.Drawing.Color.Gainsboro
        Me.btnRedo.Image = CType(resources.GetObject("btnRedo.Image"), System.Drawing.Bitmap)
        Me.btnRedo.Location = New System.Drawing.Point(296, 0)
        Me.btnRedo.Name = "btnRedo"
        Me.btnRedo.Size = New System.Drawing.Size(24, 24)
        Me.btnRedo.TabIndex = 11
        Me.ttpMain.SetToolTip(Me.btnRedo, "やり直し")
        '
        'btnUndo
        '
        Me.btnUndo.BackColor = System.Drawing.Color.Gainsboro
        Me.btnUndo.Image = CType(resources.GetObject("btnUndo.Image"), System.Drawing.Bitmap)
        Me.btnUndo.Location = New System.Drawing.Point(272, 0)
        Me.btnUndo.Name = "btnUndo"
        Me.btnUndo.Size = New System.Drawing.Size(24, 24)
        Me.btnUndo.TabIndex = 10
        Me.ttpMain.SetToolTip(Me.btnUndo, "元に戻す")
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.Gainsboro
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Bitmap)
        Me.btnSave.Location = New System.Drawing.Point(48, 0)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(24, 24)
        Me.btnSave.TabIndex = 2
        Me.ttpMain.SetToolTip(Me.btnSave, "上書き保存")
        '
        'btnOpen
        '
        Me.btnOpen.BackColor = System.Drawing.Color.Gainsboro
        Me.btnOpen.Image = CType(resources.GetObject("btnOpen.Image"), System.Drawing.Bitmap)
        Me.btnOpen.Location = New System.Drawing.Point(24, 0)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(24, 24)
        Me.btnOpen.TabIndex = 1
        Me.ttpMain.SetToolTip(Me.btnOpen, "開く")
        '
        'btnNew
        '
        Me.btnNew.BackColor = System.Drawing.Color.Gainsboro
        Me.btnNew.Image = CType(resources.GetObject("btnNew.Image"), System.Drawing.Bitmap)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(24, 24)
        Me.btnNew.TabIndex = 0
        Me.ttpMain.SetToolTip(Me.btnNew, "新規作成")
        '
        'pnlStatus
        '
        Me.pnlStatus.BackColor = System.Drawing.Color.DarkGray
        Me.pnlStatus.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblZoom, Me.cboZoom, Me.lblStatus, Me.txtGridWidth, Me.cheGridFit, Me.cheGridShow, Me.lblGrid, Me.lblCrd})
        Me.pnlStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlStatus.Location = New System.Drawing.Point(0, 360)
        Me.pnlStatus.Name = "pnlStatus"
        Me.pnlStatus.Size = New System.Drawing.Size(480, 80)
        Me.pnlStatus.TabIndex = 2
        '
        'lblZoom
        '
        Me.lblZoom.Location = New System.Drawing.Point(216, 0)
        Me.lblZoom.Name = "lblZoom"
        Me.lblZoom.Size = New System.Drawing.Size(56, 16)
        Me.lblZoom.TabIndex = 4
        Me.lblZoom.Text = "倍率(&Z):"
        '
        'cboZoom
        '
        Me.cboZoom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboZoom.Items.AddRange(New Object() {"100%", "200%", "300%", "400%", "500%", "800%", "1200%", "1600%", "3200%"})
        Me.cboZoom.Location = New System.Drawing.Point(272, 0)
        Me.cboZoom.MaxDropDownItems = 20
        Me.cboZoom.Name = "cboZoom"
        Me.cboZoom.Size = New System.Drawing.Size(72, 20)
        Me.cboZoom.TabIndex = 5
        Me.ttpMain.SetToolTip(Me.cboZoom, "倍率")
        '
        'lblStatus
        '
        Me.lblStatus.BackColor = System.Drawing.Color.Transparent
        Me.lblStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblStatus.Location = New System.Drawing.Point(0, 24)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(480, 56)
        Me.lblStatus.TabIndex = 7
        '
        'txtGridWidth
        '
        Me.txtGridWidth.BackColor = System.Drawing.Color.Gainsboro
        Me.txtGridWidth.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtGridWidth.Location = New System.Drawing.Point(160, 0)
        Me.txtGridWidth.Name = "txtGridWidth"
        Me.txtGridWidth.Size = New System.Drawing.Size(32, 12)
        Me.txtGridWidth.TabIndex = 3
        Me.txtGridWidth.Text = "10"
        Me.ttpMain.SetToolTip(Me.txtGridWidth, "グリッドの幅")
        '
        'cheGridFit
        '
        Me.cheGridFit.Appearance = System.Windows.Forms.Appearance.Button
        Me.cheGridFit.BackColor = System.Drawing.Color.Gainsboro
        Me.cheGridFit.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cheGridFit.Location = New System.Drawing.Point(104, 0)
        Me.cheGridFit.Name = "cheGridFit"
        Me.cheGridFit.Size = New System.Drawing.Size(48, 20)
        Me.cheGridFit.TabIndex = 2
        Me.cheGridFit.Text = "吸着"
        Me.cheGridFit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ttpMain.SetToolTip(Me.cheGridFit, "グリッドに吸着")
        '
        'cheGridShow
        '
        Me.cheGridShow.Appearance = System.Windows.Forms.Appearance.Button
        Me.cheGridShow.BackColor = System.Drawing.Color.Gainsboro
        Me.cheGridShow.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cheGridShow.Location = New System.Drawing.Point(56, 0)
        Me.cheGridShow.Name = "cheGridShow"
        Me.cheGridShow.Size = New System.Drawing.Size(48, 20)
        Me.cheGridShow.TabIndex = 1
        Me.cheGridShow.Text = "表示"
        Me.cheGridShow.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ttpMain.SetToolTip(Me.cheGridShow, "グリッドの表示")
        '
        'lblGrid
        '
        Me.lblGrid.Name = "lblGrid"
        Me.lblGrid.Size = New System.Drawing.Size(56, 16)
        Me.lblGrid.TabIndex = 0
        Me.lblGrid.Text = "グリッド(&G):"
        '
        'lblCrd
        '
        Me.lblCrd.BackColor = System.Drawing.Color.Transparent
        Me.lblCrd.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCrd.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCrd.Name = "lblCrd"
        Me.lblCrd.Size = New System.Drawing.Size(480, 24)
        Me.lblCrd.TabIndex = 6
        Me.lblCrd.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlBack
        '
        Me.pnlBack.AllowDrop = True
        Me.pnlBack.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlMain, Me.pnlVScroll, Me.pnlHScroll})
        Me.pnlBack.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBack.Location = New System.Drawing.Point(0, 24)
        Me.pnlBack.Name = "pnlBack"
        Me.pnlBack.Size = New System.Drawing.Size(480, 336)
        Me.pnlBack.TabIndex = 1
        '
        'pnlMain
        '
        Me.pnlMain.AllowDrop = True
        Me.pnlMain.Controls.AddRange(New System.Windows.Forms.Control() {Me.pctMain})
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(464, 320)
        Me.pnlMain.TabIndex = 0
        '
        'pctMain
        '
        Me.pctMain.BackColor = System.Drawing.Color.White
        Me.pctMain.Location = New System.Drawing.Point(128, 56)
        Me.pctMain.Name = "pctMain"
        Me.pctMain.Size = New System.Drawing.Size(200, 200)
        Me.pctMain.TabIndex = 4
        Me.pctMain.TabStop = False
        '
        'pnlVScroll
        '
        Me.pnlVScroll.Controls.AddRange(New System.Windows.Forms.Control() {Me.vscrMain})
        Me.pnlVScroll.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlVScroll.Location = New System.Drawing.Point(464, 0)
        Me.pnlVScroll.Name = "pnlVScroll"
        Me.pnlVScroll.Size = New System.Drawing.Size(16, 320)
        Me.pnlVScroll.TabIndex = 1
        '
        'vscrMain
        '
        Me.vscrMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.vscrMain.Enabled = False
        Me.vscrMain.LargeChange = 100
        Me.vscrMain.Name = "vscrMain"
        Me.vscrMain.Size = New System.Drawing.Size(16, 320)
        Me.vscrMain.TabIndex = 0
        '
        'pnlHScroll
        '
        Me.pnlHScroll.Controls.AddRange(New System.Windows.Forms.Control() {Me.hscrMain, Me.pnlScrollSpace})
        Me.pnlHScroll.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlHScroll.Location = New System.Drawing.Point(0, 320)
        Me.pnlHScroll.Name = "pnlHScroll"
        Me.pnlHScroll.Size = New System.Drawing.Size(480, 16)
        Me.pnlHScroll.TabIndex = 2
        '
        'hscrMain
        '
        Me.hscrMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.hscrMain.Enabled = False
        Me.hscrMain.LargeChange = 100
        Me.hscrMain.Name = "hscrMain"
        Me.hscrMain.Size = New System.Drawing.Size(464, 16)
        Me.hscrMain.TabIndex = 1
        '
        'pnlScrollSpace
        '
        Me.pnlScrollSpace.BackColor = System.Drawing.Color.DarkGray
        Me.pnlScrollSpace.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlScrollSpace.Location = New System.Drawing.Point(464, 0)
        Me.pnlScrollSpace.Name = "pnlScrollSpace"
        Me.pnlScrollSpace.Size = New System.Drawing.Size(16, 16)
        Me.pnlScrollSpace.TabIndex = 0
        '
        'cmnuMain
        '
        Me.cmnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnuCut, Me.cmnuCopy, Me.cmnuPaste, Me.cmnuDelete, Me.cmnuDeletePnt, Me.cmnuAll, Me.cmnuAllPnt, Me.cmnuShortCutBar1, Me.cmnuGroup, Me.cmnuOrder, Me.cmnuStatic, Me.cmnuShortCutBar2, Me.cmnuExtFig, Me.cmnuShortCutBar3, Me.cmnuFig, Me.cmnuPnt})
        '
        'cmnuCut
        '
        Me.cmnuCut.Index = 0
        Me.cmnuCut.Text = "切り取り(&T)"
        '
        'cmnuCopy
        '
        Me.cmnuCopy.Index = 1
        Me.cmnuCopy.Text = "コピー(&C)"
        '
        'cmnuPaste
        '
        Me.cmnuPaste.Index = 2
        Me.cmnuPaste.Text = "貼り付け(&P)"
        '
        'cmnuDelete
        '
        Me.cmnuDelete.Index = 3
        Me.cmnuDelete.Text = "削除(&D)"
        '
        'cmnuDeletePnt
        '
        Me.cmnuDeletePnt.Index = 4
        Me.cmnuDeletePnt.Text = "点を削除(&N)"
        '
        'cmnuAll
        '
        Me.cmnuAll.Index = 5
        Me.cmnuAll.Text = "図形を全て選択(&A)"
        '
        'cmnuAllPnt
        '
        Me.cmnuAllPnt.Index = 6
        Me.cmnuAllPnt.Text = "点を全て選択(&I)"
        '
        'cmnuShortCutBar1
        '
        Me.cmnuShortCutBar1.Index = 7
        Me.cmnuShortCutBar1.Text = "-"
        '
        'cmnuGroup
        '
        Me.cmnuGroup.Index = 8
        Me.cmnuGroup.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnuGroupN, Me.cmnuGroupR})
        Me.cmnuGroup.Text = "グループ(&G)"
        '
        'cmnuGroupN
        '
        Me.cmnuGroupN.Index = 0
        Me.cmnuGroupN.Text = "グループ化(&G)"
        '
        'cmnuGroupR
        '
        Me.cmnuGroupR.Index = 1
        Me.cmnuGroupR.Text = "グループ解除(&U)"
        '
        'cmnuOrder
        '
        Me.cmnuOrder.Index = 9
        Me.cmnuOrder.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnuOrderFront, Me.cmnuOrderBack})
        Me.cmnuOrder.Text = "順序(&O)"
        '
        'cmnuOrderFront
        '
        Me.cmnuOrderFront.Index = 0
        Me.cmnuOrderFront.Text = "最前面へ移動(&F)"
        '
        'cmnuOrderBack
        '
        Me.cmnuOrderBack.Index = 1
        Me.cmnuOrderBack.Text = "最背面へ移動(&B)"
        '
        'cmnuStatic
        '
        Me.cmnuStatic.Index = 10
        Me.cmnuStatic.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnuStaticN, Me.cmnuStaticA, Me.cmnuStaticU, Me.cmnuStaticE})
        Me.cmnuStatic.Text = "固定(&B)"
        '
        'cmnuStaticN
        '
        Me.cmnuStaticN.Index = 0
        Me.cmnuStaticN.Text = "図形を固定(&S)"
        '
        'cmnuStaticA
        '
        Me.cmnuStaticA.Index = 1
        Me.cmnuStaticA.Text = "図形を全て固定(A)"
        '
        'cmnuStaticU
        '
        Me.cmnuStaticU.Index = 2
        Me.cmnuStaticU.Text = "図形を全て固定解除(&U)"
        '
        'cmnuStaticE
        '
        Me.cmnuStaticE.Index = 3
        Me.cmnuStaticE.Text = "固定・非固定入れ替え(&E)"
        '
        'cmnuShortCutBar2
        '
        Me.cmnuShortCutBar2.Index = 11
        Me.cmnuShortCutBar2.Text = "-"
        '
        'cmnuExtFig
        '
        Me.cmnuExtFig.Index = 12
        Me.cmnuExtFig.Text = "図形の変形(&E)..."
        '
        'cmnuShortCutBar3
        '
        Me.cmnuShortCutBar3.Index = 13
        Me.cmnuShortCutBar3.Text = "-"
        '
        'cmnuFig
        '
        Me.cmnuFig.Index = 14
        Me.cmnuFig.Text = "図形設定(&F)..."
        '
        'cmnuPnt
        '
        Me.cmnuPnt.Index = 15
        Me.cmnuPnt.Text = "点の設定(&Q)..."
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.Color.Gray
        Me.ClientSize = New System.Drawing.Size(480, 440)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlBack, Me.pnlToolBar, Me.pnlStatus})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Menu = Me.mnuMain
        Me.Name = "frmMain"
        Me.Text = TOOL_NAME
        Me.pnlToolBar.ResumeLayout(False)
        Me.pnlStatus.ResumeLayout(False)
        Me.pnlBack.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlVScroll.ResumeLayout(False)
        Me.pnlHScroll.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
