
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Opens the main window as the program does and reaches what no control reaches by reflection.
''' </summary>
Friend Class Harness
    Implements IDisposable

    Public ReadOnly F As frmMain
    Private Const BF As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    Public Sub New()
        F = New frmMain()
        F.Show()
        Application.DoEvents()
    End Sub

    Public Function GetF(ByVal name As String) As Object
        Return GetType(frmMain).GetField(name, BF).GetValue(F)
    End Function

    Public Sub SetF(ByVal name As String, ByVal value As Object)
        GetType(frmMain).GetField(name, BF).SetValue(F, value)
    End Sub

    Public Function Run(ByVal name As String, ParamArray args() As Object) As Object
        Dim types() As Type = Array.ConvertAll(args, Function(a) a.GetType())
        Dim m As MethodInfo = GetType(frmMain).GetMethod(name, BF, Nothing, types, Nothing)
        If m Is Nothing Then m = GetType(frmMain).GetMethod(name, BF)
        Return m.Invoke(F, args)
    End Function

    Public ReadOnly Property Figs As clsFigure()
        Get
            Dim n As Integer = CInt(GetF("FigNum"))
            Dim a() As clsFigure = CType(GetF("Fig"), clsFigure())
            If n = 0 Then Return New clsFigure() {}
            ReDim Preserve a(n - 1)
            Return a
        End Get
    End Property

    Public ReadOnly Property SelNum As Integer
        Get
            Return CInt(GetF("SelNum"))
        End Get
    End Property

    ''' <summary>Sends a mouse event to pctMain at sheet point (x, y).</summary>
    Public Sub Mouse(ByVal kind As String, ByVal x As Single, ByVal y As Single, Optional ByVal btn As MouseButtons = MouseButtons.Left, Optional ByVal clicks As Integer = 1)
        Dim zm As Single = CSng(GetF("zmpower"))
        Dim ofs As Point = CType(GetF("picOffset"), Point)
        Dim p As New Point(CInt(x * zm) + ofs.X - F.pctMain.Left, CInt(y * zm) + ofs.Y - F.pctMain.Top)
        Dim e As New MouseEventArgs(btn, clicks, p.X, p.Y, 0)
        GetType(Control).GetMethod("OnMouse" & kind, BF).Invoke(F.pctMain, New Object() {e})
        Application.DoEvents()
    End Sub

    Public Sub Click(ByVal x As Single, ByVal y As Single, Optional ByVal btn As MouseButtons = MouseButtons.Left)
        Mouse("Down", x, y, btn)
        Mouse("Up", x, y, btn)
    End Sub

    Public Sub Drag(ByVal x0 As Single, ByVal y0 As Single, ByVal x1 As Single, ByVal y1 As Single)
        Mouse("Down", x0, y0)
        Mouse("Move", (x0 + x1) / 2, (y0 + y1) / 2)
        Mouse("Move", x1, y1)
        Mouse("Up", x1, y1)
    End Sub

    ''' <summary>Presses or releases a key on the form (Shift, Ctrl, PageDown...).</summary>
    Public Sub Key(ByVal k As Keys, ByVal down As Boolean)
        Dim e As New KeyEventArgs(k)
        GetType(Form).GetMethod(If(down, "OnKeyDown", "OnKeyUp"), BF).Invoke(F, New Object() {e})
    End Sub

    ''' <summary>Draws a rectangle by two clicks in mode 四角形, then returns to mode 範囲.</summary>
    Public Sub DrawBox(ByVal mode As RadioButton, ByVal x0 As Single, ByVal y0 As Single, ByVal x1 As Single, ByVal y1 As Single)
        mode.Checked = True
        Click(x0, y0)
        Click(x1, y1)
        F.radModeArea.Checked = True
    End Sub

    ''' <summary>Puts a text figure at (x, y) through the figure dialog of mode 文字, then returns to mode 範囲.</summary>
    Public Sub DrawText(ByVal x As Single, ByVal y As Single, ByVal text As String, ByVal command As Boolean)
        F.radModeWord.Checked = True
        OnDialog(Of frmFig)(Sub(d)
                                d.cboWord.Text = text : d.cheWordCommand.Checked = command
                                d.btnOK.PerformClick()
                            End Sub)
        Click(x, y)
        F.radModeArea.Checked = True
    End Sub

    ''' <summary>Runs act on the next modal dialog of type T once it shows (the newest form of T open).</summary>
    Public Shared Sub OnDialog(Of T As Form)(ByVal act As Action(Of T))
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 Dim top As T = Nothing
                                 For Each frm As Form In Application.OpenForms
                                     If TypeOf frm Is T AndAlso frm.Visible Then top = CType(frm, T)
                                 Next
                                 If top IsNot Nothing Then
                                     tmr.Stop() : tmr.Dispose()
                                     act(top)
                                 End If
                             End Sub
        tmr.Start()
    End Sub

    ''' <summary>The parts (groups) as [first figure,figure count]...</summary>
    Public Function Parts() As String
        Dim par() As mdlMain.TImport = CType(GetF("Par"), mdlMain.TImport())
        Dim s As String = ""
        For i As Integer = 0 To CInt(GetF("ParNum")) - 1
            s &= "[" & par(i).SI & "," & par(i).PFNum & "]"
        Next
        Return s
    End Function

    ''' <summary>Where SetSelPoint puts the handle of sheet point (x, y).</summary>
    Public Function HandleAt(ByVal x As Single, ByVal y As Single) As Point
        Dim zm As Single = CSng(GetF("zmpower"))
        Dim ofs As Point = CType(GetF("picOffset"), Point)
        Return New Point(CInt(x * zm) + ofs.X - 2, CInt(y * zm) + ofs.Y - 2)
    End Function

    ''' <summary>Moves a scroll bar as a user does, raising its Scroll event.</summary>
    Public Shared Sub Scroll(ByVal s As ScrollBar, ByVal v As Integer)
        s.Value = v
        GetType(ScrollBar).GetMethod("OnScroll", BF).Invoke(s, New Object() {New ScrollEventArgs(ScrollEventType.ThumbPosition, v)})
    End Sub

    Public Shared Function TempFile(ByVal ext As String) As String
        Return Path.Combine(Path.GetTempPath(), "drawork_" & Guid.NewGuid().ToString("N") & "." & ext)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        SetF("dirty", False)
        F.Close()
        F.Dispose()
        Application.DoEvents()
    End Sub
End Class

''' <summary>Puts drawork.ini (the test host's, or the one given) back as it was, since the tests share it with every run.</summary>
Friend Class IniKeep
    Implements IDisposable
    Public Shared ReadOnly IniPath As String = Path.Combine(Application.StartupPath, "drawork.ini")
    Private ReadOnly ini As String, bytes() As Byte
    Public Sub New(Optional ByVal iniFile As String = Nothing)
        ini = If(iniFile, IniPath)
        If File.Exists(ini) Then bytes = File.ReadAllBytes(ini)
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        If bytes Is Nothing Then File.Delete(ini) Else File.WriteAllBytes(ini, bytes)
    End Sub
End Class
