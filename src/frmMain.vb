Option Strict On
Option Explicit On 

Imports System
Imports System.Math
Imports System.IO
Imports Microsoft.Win32

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Constants"

    'Constants for program information
    Private Const TOOL_NAME As String = "drawork"

    Private Const MAXSHELLNUM As Integer = 16
    Private Const MAXPARSIZEW As Integer = 32768
    Private Const MAXPARSIZEH As Integer = 32768

    'The key status.
    Private Const KEYSHIFT As Byte = 1
    ''' <summary>
    ''' These values are separate bits, so several can be ORed into the one Byte held in shift and
    ''' tested with And. A new flag must take the next free power of two. All five together make 31,
    ''' well inside a Byte.
    ''' </summary>
    Private Const KEYCTRL As Byte = 2
    Private Const KEYALT As Byte = 4
    Private Const KEYHIDE As Byte = 8
    Private Const KEYAREA As Byte = 16

    'For parameter of interval of line style.
    Private Const LINTERVAL As Integer = 1 'Interval of point *2
    Private Const LINTERVALDASH As Integer = 4 'Interval of line for dash.
    Private Const LINTERVALDOT As Integer = 1 'Interval of point of dot.
    Private Const LINTERVALDASHDOT1 As Integer = 10 'Interval of dash in dash-dot.
    Private Const LINTERVALDASHDOT2 As Integer = 1 'Interval of point in dash-dot.

    'Parameters for the arrow.
    Private Const ARROW_PARAM As Single = 10
    Private Const ARROW_ANGLE As Single = 2.8F

    'The character which separates the function and range of x
    Private Const FUNC_SPL_CHAR As Char = ";"c

    'Minimum of the size of the figure
    Private Const FIGSIZE_MIN As Single = 1

    'color of a grid
    Private Const GRID_COLOR As Integer = 8421504 'Gray = &H808080

    'color of a point of the selected figure
    Private Const SELECTED_COLOR As Integer = 255 'RED
    ''' <summary>
    ''' For SELECTED_COLOR (255) to be red, these integers keep red in the low byte, as
    ''' &amp;H0000FF. New colours must use the same byte order. Zero is black in any order.
    ''' </summary>
    Private Const NOT_SELECTED_COLOR As Integer = 0 'BLACK
    Private Const DEFAULT_COLOR As Integer = 0
    'color of a selected point
    Private Const SELECTED_COLOR_P As Integer = 192

    'color of a point which is not selected.
    Private Const NOT_SELECTED_COLOR_P As Integer = 8388608

    'color of a copied area
    Private Const COPY_COLOR_P As Integer = 32896

    'Constants for positions of the labels.
    Private Const LBLNUMA As Integer = 8
    ''' <summary>
    ''' LBLNUMF is 9, which is LBLNUMA plus LBLNUMW (8 + 1).
    ''' </summary>
    Private Const LBLNUMW As Integer = 1
    Private Const LBLNUMF As Integer = 9

    ''' <summary>
    ''' Positions 0 to 7 run clockwise round the border from top-left, so the position opposite i is
    ''' (i + 4) Mod 8, for example LBLTL (0) and LBLBR (4). The centre, LBLMC, takes 8, the first
    ''' index after the LBLNUMA border positions.
    ''' </summary>
    Private Const LBLTL As Integer = 0
    Private Const LBLTC As Integer = 1
    Private Const LBLTR As Integer = 2
    Private Const LBLMR As Integer = 3
    Private Const LBLBR As Integer = 4
    Private Const LBLBC As Integer = 5
    Private Const LBLBL As Integer = 6
    Private Const LBLML As Integer = 7
    Private Const LBLMC As Integer = 8

    'Constants for word style number
    Private Const LBLW As Integer = 0

    'Chain type 2 for figure
    Private Const LW As Integer = 2

    'value for normality layer
    Private Const LAYERNORMAL As Integer = 0
    'value for locked static layer
    Private Const LAYERSTATIC As Integer = 1
    'Value of static layer is locked or editable.
    Private Const LAYEREDITABLE As Integer = 0

    'parameter of scroll bar
    Private Const SCROLLLARGECHANGE As Integer = 32
    Private Const SCROLLMARGIN As Integer = 128

    'constants for copy
    Private Const COPYSPLCHAR As String = Chr(29) 'Separation character
    ''' <summary>
    ''' Chr(29) above is the ASCII group separator, a control character that typed text seldom
    ''' holds, so it can split the fields of copied data. COPYHEADER marks text as figure data.
    ''' </summary>
    Private Const COPYHEADER As String = "FigureData" 'Header character string

    'constants for file input/output
    Private Const UDLEN As Integer = 16 'The number of un-/redo data
    ''' <summary>
    ''' A single space separates fields, so no field written with it may itself contain a space, or
    ''' it reads back as two fields.
    ''' </summary>
    Private Const FILESPLCHAR As String = " " 'Separation character
    Private Const FILEHEADER As String = "DataVersion"
    Private Const FILEVERSION As Integer = 5
    ''' <summary>
    ''' Shift_JIS cannot represent every Unicode character, so text outside it does not survive a
    ''' save and reload. Files must be read back with this same encoding, or non-ASCII text is
    ''' garbled.
    ''' </summary>
    Private Const FILEENCODING As String = "shift_jis"

    'Constants for ini file.
    Private Const INI_NAME As String = "drawork.ini"
    ''' <summary>
    ''' Settings are looked up by this section name, so renaming it leaves values saved under the
    ''' old name unread.
    ''' </summary>
    Private Const SEC_NAME As String = "Customize"

    'ini file
    Private Const DEFSGRIDBOOL As Boolean = True 'Default status of showing grid.
    Private Const DEFFGRIDBOOL As Boolean = True 'Default status of fitting to grid.
    Private Const DEFAUTOSAVEBOOL As Boolean = True 'Default status of making backup

    ''' <summary>
    ''' The default grid interval must lie within MINDOTWIDTH to MAXDOTWIDTH (4 to 100).
    ''' </summary>
    Private Const DEFDOTWIDTH As Integer = 10 'Default interval of grid.
    Private Const MAXDOTWIDTH As Integer = 100 'Maximum interval of grid.
    Private Const MINDOTWIDTH As Integer = 4 'Minimum interval of grid.

    Private Const DEFSIZEW As Integer = 400 'The width of default PS.
    Private Const DEFSIZEH As Integer = 400 'The height of default PS.
    Private Const DEFFORMSIZEW As Integer = 600 'The width of default form.
    Private Const DEFFORMSIZEH As Integer = 600 'The height of default form.

    'Char of default word string
    Private Const DEFWORDSTR As String = "String"
    'Default font size
    Private Const DEFWORDSIZE As Integer = 12
    'Default font name
    Private Const DEFWORDFONT As clsPSFont.EFONT = clsPSFont.EFONT.Times_R
    'Default character object
    Private Const DEFWORDCOMMAND As Boolean = False 'Character object is  default not active.
    'Default zoom rate for character in X and Y direction
    Private Const DEFWORDZOOMX As Single = 1
    Private Const DEFWORDZOOMY As Single = 1

    'Default interval of line for function
    Private Const DEFTINTERVAL As Single = 0.1F

    'Default zoom rate for function in X and Y direction
    Private Const DEFFUNCZOOMX As Single = 10
    Private Const DEFFUNCZOOMY As Single = 10

    'Default extension of bitmap file
    Private Const DEFPICEXT As String = "bmp"

    'The length of bitmap extension
    Private Const BMPEXTENSION As Integer = 3

    'Poitn to mile inch
    Private Const POINTTOMILINCH As Single = 13.837F

    'Default font size for TeX
    Private Const DEFFONTSIZETEX As Single = 10
#End Region

#Region "Variables related to status of user's action"
    'Automation status flags
    Private autoResizeBool As Boolean
    Private autoScrollBool As Boolean

    'Current key status.
    Private shift As Byte

    'Counter of Ctrl key releases.
    Private ctrlCount As Integer
    Private ctrlCountD As Integer

    'The start position of the mouse drag in the image.
    Private mousePoint_pic As Point

    'The position at which the mouse button is pressed.
    Private selPointAreaO As PointF 'Start of SelectorArea of the figure.
    Private selPointAreaU As PointF 'Start of DrawArea of a figure or start of the figure.
    Private selPointAreaV As PointF 'Start of the figure.

    'The position of the mouse pointer when pushing or releasing a mouse button.
    Private moveStart_pic As PointF
    Private moveEnd_pic As PointF
    Private dragStart_pic As Point

    'The mouse pointer status.  If the mouse pointer is higher than image, return false.
    Private AreaBool As Boolean
    Private DragBool As Boolean
    Private copyPointBool As Boolean

    'Flad of mouse point is on the picture.
    Private onPic As Boolean

    'Variables for memory the group of elements.
    'The shapes.
    Private Fig() As clsFigure
    ''' <summary>
    ''' Fig, Sel, selPoint, Par, lblPlace and ud are declared without bounds, so each is Nothing
    ''' until first ReDim. Reading an element or its Length before then throws.
    ''' </summary>
    Private FigNum As Integer
    'For shape selected flag
    Private Sel() As Integer
    Private SelNum As Integer
    Private selPoint() As Integer
    Private selPointNum As Integer

    'The width and height of each cell of grid.
    Private Siz As SizeF

    'Check box
    Private LinkBool As Boolean

    'Information of pasted item
    Private Par() As mdlMain.TImport
    Private ParNum As Integer
    Private StretchBool As Boolean

    'Editing mode
    Private WMode As mdlMain.EMODE

    'Information of the font used for shape
    Private psFont As clsPSFont

    'Method of making same size of shape
    'shape size is integral multiple or not
    Private FGridBool As Boolean
    'grid on or off
    Private SGridBool As Boolean

    'Interval of the grid
    Private gridInterval As Integer

    'status of auto save
    Private autosavebool As Boolean

    'Parameter for enlarging picture box
    Private zmpower As Single
    Private picOffset As Point

    'Current figure information.
    Private shp As clsShape

    'Static Labels
    Private lblPlace() As Label
    Private lblPlaceNum As Integer

    'This flag represents that data is modified or not.
    Private dirty As Boolean

    'Un-/Redo information
    Private ud() As mdlMain.TFigSta
    ''' <summary>
    ''' The As Integer applies to all four names, and each starts at 0.
    ''' </summary>
    Private nowUD, bndUD, rbndUD, clnUD As Integer
#End Region

#Region "Variables related file"
    'This variable is setting file infermation. 
    Private WithEvents fileinf As clsFile

    'Dialog box of file and directory.
    Private NowDir As String 'Current directory of import.
    Private fstrDlg As String 'Current folder of export
    Private saveEnd As Boolean ' save dialog box is returned

#End Region

#Region "Variables related other application"
    'Variables for ini file.
    Dim ini As clsIni
#End Region

#Region "Overriding Forms methods"
    'Windows Form Designer generated code

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public Sub New()
        MyBase.New()

        ctrlCountD = 0
        ' This is set before InitializeComponent so that any handler raised while the designer
        ' code sets control properties sees a zoom of 1, not the Single default of 0.
        zmpower = 1

        'Call for Windows Form Designer.
        InitializeComponent()
    End Sub

    'Dispose any resources it is using.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed members are released only when disposing is True, meaning Dispose was called
        ' directly. On the finalizer path, those objects may already have been finalized and must
        ' not be touched.
        If disposing Then
            'Deletes the unneeded pictures and memory.
            DisposeMemory()
            ' components stays Nothing when the designer created no non-visual components.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call comes last on both paths, so the window handle is released after
        ' everything that may still use it.
        MyBase.Dispose(disposing)
    End Sub
#End Region

#Region "Windows Form methods"
    ''' <summary>
    ''' InitializeComponent assigns these fields. Because they are WithEvents, assigning a new
    ''' object to one unhooks its Handles clauses from the old control and attaches them to the new
    ''' one.
    ''' </summary>
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTool As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSave As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileBar1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuImport As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileBar2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEps As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBmp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileBar3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUndo As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRedo As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditBar1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditBar2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFig As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEnvironment As System.Windows.Forms.MenuItem
    Friend WithEvents pnlToolBar As System.Windows.Forms.Panel
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents pnlStatus As System.Windows.Forms.Panel
    Friend WithEvents lblGrid As System.Windows.Forms.Label
    Friend WithEvents cheGridShow As System.Windows.Forms.CheckBox
    Friend WithEvents btnOpen As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnUndo As System.Windows.Forms.Button
    Friend WithEvents btnRedo As System.Windows.Forms.Button
    Friend WithEvents radModeArea As System.Windows.Forms.RadioButton
    Friend WithEvents radModeLine As System.Windows.Forms.RadioButton
    Friend WithEvents radModeRectangle As System.Windows.Forms.RadioButton
    Friend WithEvents radModeEllipse As System.Windows.Forms.RadioButton
    Friend WithEvents radModeWord As System.Windows.Forms.RadioButton
    Friend WithEvents cheGridFit As System.Windows.Forms.CheckBox
    Friend WithEvents lblCrd As System.Windows.Forms.Label
    Friend WithEvents mnuDeletePnt As System.Windows.Forms.MenuItem
    Friend WithEvents txtGridWidth As System.Windows.Forms.TextBox
    Friend WithEvents mnuParts As System.Windows.Forms.MenuItem
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents mnuCut As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPaste As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCopy As System.Windows.Forms.MenuItem
    Friend WithEvents btnCut As System.Windows.Forms.Button
    Friend WithEvents btnCopy As System.Windows.Forms.Button
    Friend WithEvents btnPaste As System.Windows.Forms.Button
    Friend WithEvents mnuExtAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExtFig As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolBar1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolBar2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGroupR As System.Windows.Forms.MenuItem
    Friend WithEvents ttpMain As System.Windows.Forms.ToolTip
    Friend WithEvents mnuTex As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuMain As System.Windows.Forms.ContextMenu
    Friend WithEvents cmnuCut As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuCopy As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuPaste As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuDelete As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuDeletePnt As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuShortCutBar1 As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuFig As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuExtFig As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuOrder As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuGroupR As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuShortCutBar2 As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuShortCutBar3 As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuOrderFront As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuOrderBack As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPnt As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuPnt As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAllPnt As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuAll As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuAllPnt As System.Windows.Forms.MenuItem
    Friend WithEvents radModeFunc As System.Windows.Forms.RadioButton
    Friend WithEvents mnuMode As System.Windows.Forms.MenuItem
    Friend WithEvents mnuModeArea As System.Windows.Forms.MenuItem
    Friend WithEvents mnuModeLine As System.Windows.Forms.MenuItem
    Friend WithEvents mnuModeRectangle As System.Windows.Forms.MenuItem
    Friend WithEvents mnuModeEllipse As System.Windows.Forms.MenuItem
    Friend WithEvents mnuModeWord As System.Windows.Forms.MenuItem
    Friend WithEvents mnuModeFunc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditBar3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditBar4 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOrder As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOrderFront As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOrderBack As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuVersion As System.Windows.Forms.MenuItem
    Friend WithEvents mnuObject As System.Windows.Forms.MenuItem
    Friend WithEvents mnuObjectBar2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuConnectPnt As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSlicePnt As System.Windows.Forms.MenuItem
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnEps As System.Windows.Forms.Button
    Friend WithEvents btnTex As System.Windows.Forms.Button
    Friend WithEvents cboZoom As System.Windows.Forms.ComboBox
    Friend WithEvents lblZoom As System.Windows.Forms.Label
    Friend WithEvents pnlBack As System.Windows.Forms.Panel
    Friend WithEvents pnlHScroll As System.Windows.Forms.Panel
    Friend WithEvents pnlVScroll As System.Windows.Forms.Panel
    Friend WithEvents pnlScrollSpace As System.Windows.Forms.Panel
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pctMain As System.Windows.Forms.PictureBox
    Friend WithEvents vscrMain As System.Windows.Forms.VScrollBar
    Friend WithEvents hscrMain As System.Windows.Forms.HScrollBar
    Friend WithEvents btnBmp As System.Windows.Forms.Button
    Friend WithEvents mnuHelpFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpBar1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToLine As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGroupN As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuGroupN As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGroup As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuGroup As System.Windows.Forms.MenuItem
    Friend WithEvents mnuStatic As System.Windows.Forms.MenuItem
    Friend WithEvents mnuStaticN As System.Windows.Forms.MenuItem
    Friend WithEvents mnuStaticA As System.Windows.Forms.MenuItem
    Friend WithEvents mnuStaticU As System.Windows.Forms.MenuItem
    Friend WithEvents mnuStaticE As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuStatic As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuStaticN As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuStaticA As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuStaticU As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuStaticE As System.Windows.Forms.MenuItem
#End Region

End Class
