Imports VB = Microsoft.VisualBasic

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Function ShowDialogExtend(ByVal mode As Boolean) As System.Windows.Forms.DialogResult
        '--------------------------------------------------------------
        ' flow     : Dialog of extension of transformation in order to get
        '          : extension of an object
        ' param in:    byVal mode As Boolean : False to extend select figures
        '              by dialog
        '          :               True to extend all figures by dialog
        ' param out:       ShowDialogExtend : Button pushed on the dialog
        ' note     :
        ' assume   :
        ' date     : 15 Oct. 2002
        '--------------------------------------------------------------
        Dim Ext As PointF ' value of extension
        Dim Level As clsFigure.EEXT
        Dim se As Integer
        Dim picO As Point
        Dim ret As DialogResult
        Dim lwRate As Single
        ' The zoom is read once so that SetSelMove, SnapToGridP and the conversion back to figure
        ' coordinates all use the same value.
        Dim zm As Single = zmpower ' zoom power used for this transform

        ' offset on Main dialog
        picO.X = picOffset.X - pctMain.Left
        picO.Y = picOffset.Y - pctMain.Top
        ' -1 means no thickening. Thicken runs only when lwRate > 0.
        lwRate = -1
        ShowDialogExtend = DialogResult.Cancel

        ' mode True transforms all figures about the canvas centre and resizes the canvas. False
        ' transforms only the selection about its snapped midpoint.
        Using dlg As New frmExtend(mode)
            With dlg
                ret = .ShowDialog(Me)

                If ret = DialogResult.OK Then
                    ' Get level of transform
                    If .radExtend.Checked Then Level = clsFigure.EEXT.Extend
                    If .radExtendH.Checked Then Level = clsFigure.EEXT.ExtendH
                    If .radExtendV.Checked Then Level = clsFigure.EEXT.ExtendV
                    ' Mirror levels leave Ext at (0,0). Only Level is used for them.
                    If .radMove.Checked Then Level = clsFigure.EEXT.MOVE
                    If .radMirrorL.Checked Then Level = clsFigure.EEXT.MirrorL
                    If .radMirrorU.Checked Then Level = clsFigure.EEXT.MirrorU
                    If .radRotateL.Checked Then Level = clsFigure.EEXT.RotateL
                    If .radRotateR.Checked Then Level = clsFigure.EEXT.RotateR

                    ' Get transform
                    Select Case Level
                        Case clsFigure.EEXT.Extend
                            Ext.X = GetNumSng(.txtExtend.Text, 0.001, 10000)
                            Ext.Y = Ext.X
                            ' The same factor is used for line widths only when the check box is
                            ' ticked.
                            If .cheExtendLW.Checked Then lwRate = Ext.X
                        Case clsFigure.EEXT.ExtendH
                            Ext.X = GetNumSng(.txtExtend.Text, 0.001, 10000)
                            ' 100 leaves the other axis unchanged, so the factor appears to be a
                            ' percentage.
                            Ext.Y = 100
                            If .cheExtendLW.Checked Then lwRate = Ext.X
                        Case clsFigure.EEXT.ExtendV
                            Ext.X = 100
                            Ext.Y = GetNumSng(.txtExtend.Text, 0.001, 10000)
                            If .cheExtendLW.Checked Then lwRate = Ext.Y
                        Case clsFigure.EEXT.MOVE
                            Ext.X = GetNumSng(.txtMoveX.Text, -10000, 10000)
                            Ext.Y = GetNumSng(.txtMoveY.Text, -10000, 10000)
                        Case clsFigure.EEXT.RotateL
                            Ext.X = GetNumSng(.cboRotate.Text, -360, 360)
                            Ext.Y = Math.Sin(DegToRad(Ext.X))
                            ' Cos and sin are packed into Ext.X and Ext.Y. Y must be computed
                            ' before X is overwritten, because X still holds the angle in degrees.
                            ' Example: 90 gives X=0, Y=1.
                            Ext.X = Math.Cos(DegToRad(Ext.X))

                        Case clsFigure.EEXT.RotateR
                            Ext.X = GetNumSng(.cboRotate.Text, -360, 360)
                            ' The angle is negated, so a right rotation by 90 gives X=0, Y=-1.
                            Ext.Y = Math.Sin(DegToRad(-Ext.X))
                            Ext.X = Math.Cos(DegToRad(-Ext.X))
                    End Select

                    If mode Then
                        ' All figures case
                        Call RemoveSel()
                        ' Thicken all
                        If lwRate > 0 Then
                            For se = 0 To FigNum - 1
                                Fig(se).Thicken(lwRate)
                            Next
                        End If

                        ' Transform
                        Dim movd As PointF = New PointF(Siz.Width / 2, Siz.Height / 2)

                        For se = 0 To FigNum - 1
                            ' Call clsFigure type method
                            Call Fig(se).TransformFigPoint(movd, Level, Ext)
                        Next

                        ' Change Picture Size
                        Call ChangeSize(Level, Ext)

                        For se = 0 To FigNum - 1
                            ' Call clsFigure type method
                            Call Fig(se).TransformFigPoint(movd, clsFigure.EEXT.MOVE, New PointF(Siz.Width / 2 - movd.X, Siz.Height / 2 - movd.Y))
                        Next

                        ' Set picurebox Size
                        Call SetPictureSize()
                        Call PaintGrid()
                    Else
                        ' For selected figures
                        If mode = False Then
                            Call SetSelMove(False, zm, picO)
                        End If

                        ' Thicken all
                        If lwRate > 0 Then
                            For se = 0 To SelNum - 1
                                Fig(Sel(se)).Thicken(lwRate)
                            Next
                        End If

                        ' Transform
                        Dim movd As PointF = Me.SnapToGridP(New PointF((moveStart_pic.X + moveEnd_pic.X) / 2, (moveStart_pic.Y + moveEnd_pic.Y) / 2), 1, True, zm, picO)
                        For se = 0 To SelNum - 1
                            ' Call clsFigure type method
                            Call Fig(Sel(se)).TransformFigPoint(New PointF((movd.X - picO.X) / zm, (movd.Y - picO.Y) / zm), Level, Ext)
                        Next

                        ' Set PSPoint rectangle
                        Call SetSelPoint()
                    End If
                    ' Set to not saved if not saved yet
                    Call SetDirty()
                    ' redraw the whole figures 
                    Call DrawFig()
                End If
            End With
        End Using

        ' These run after both OK and Cancel, so the grid and figures are always redrawn.
        Call GetGrid()
        Call DrawFig()
        ShowDialogExtend = ret
    End Function

    ''' <summary>
    ''' Resizes the sheet for a transform of all figures (Ext: percentages, or cosine and sine).
    ''' </summary>
    Private Sub ChangeSize(ByVal Level As clsFigure.EEXT, ByVal Ext As PointF)
        Dim w As Single = Siz.Width, h As Single = Siz.Height
        Select Case Level
            Case clsFigure.EEXT.EXTEND, clsFigure.EEXT.EXTENDH, clsFigure.EEXT.EXTENDV
                Siz = New SizeF(w * Ext.X / 100.0F, h * Ext.Y / 100.0F)
            Case clsFigure.EEXT.ROTATEL, clsFigure.EEXT.ROTATER
                Siz = New SizeF(Math.Abs(w * Ext.X) + Math.Abs(h * Ext.Y), Math.Abs(w * Ext.Y) + Math.Abs(h * Ext.X))
        End Select
    End Sub

    Private Sub InitDialogFig(ByRef f As frmFig)
        '--------------------------------------------------------------
        ' flow     : Initialize the figure parameter dialog.
        ' param in:     byRef f as frmFig : Dialogs to be initialized
        ' param out:
        ' note     :
        ' assume   :
        ' date     : 25 Jan. 2003
        '--------------------------------------------------------------
        ' local variable
        Dim i As Integer                ' index of selected figure
        Dim buf() As String            ' field of buffer

        ' Initialize the figure parameter dialog 
        ComAct = True
        ' Every selected figure is passed to the same controls in turn, not just the first one.
        For i = 0 To SelNum - 1

            Select Case Fig(Sel(i)).FKind   'for figures have Unlocked tag. FKind distingush FFig type.
                Case clsFigure.EFKIND.FLINE, clsFigure.EFKIND.FRECTANGLE, clsFigure.EFKIND.FELLIPSE, clsFigure.EFKIND.FFUNC
                    f.SetCheckBox(f.cheUnlock, Fig(Sel(i)).Unlocked)
            End Select

            ' FFUNC is left out here because it shows LWidth as its interval in cboTInterval.
            Select Case Fig(Sel(i)).FKind   'for figures have LWidth/LKind tag. FKind distingush FFig type.
                Case clsFigure.EFKIND.FLINE, clsFigure.EFKIND.FRECTANGLE, clsFigure.EFKIND.FELLIPSE
                    f.SetComboBox(f.cboLWidth, Fig(Sel(i)).LWidth.ToString)
                    f.SetComboBox(f.cboLKind, Fig(Sel(i)).Dot)
            End Select

            ' Set parameters if it is avairable
            Select Case Fig(Sel(i)).FKind
                ' FLINE Contains Closed
                Case clsFigure.EFKIND.FLINE
                    f.SetCheckBox(f.cheCurve, Fig(Sel(i)).Curved)
                    f.SetCheckBox(f.cheClose, Fig(Sel(i)).Closed)
                    f.SetComboBox(f.cboArrow, Fig(Sel(i)).Arrow)
                Case clsFigure.EFKIND.FRECTANGLE
                    f.SetComboBox(f.cboRoundX, Fig(Sel(i)).RoundRate.X.ToString)
                    f.SetComboBox(f.cboRoundY, Fig(Sel(i)).RoundRate.Y.ToString)
                Case clsFigure.EFKIND.FELLIPSE
                    f.SetComboBox(f.cboAngleStart, Fig(Sel(i)).AngleS.ToString)
                    f.SetComboBox(f.cboAngleEnd, Fig(Sel(i)).AngleE.ToString)
                    f.SetCheckBox(f.cheClose, Fig(Sel(i)).Closed)

                Case clsFigure.EFKIND.FWORD
                    f.SetComboBox(f.cboWord, Fig(Sel(i)).TStr)
                    f.SetComboBox(f.cboFontSize, Fig(Sel(i)).FontSize.ToString)
                    Call f.SetComboFont(Fig(Sel(i)).FontKind)
                    Call f.SetComboFontStyle(Fig(Sel(i)).FontKind)
                    f.SetCheckBox(f.cheWordCommand, Fig(Sel(i)).UseCommand)
                    f.SetComboBox(f.cboWordZoomX, Fig(Sel(i)).Zoom.X.ToString)
                    f.SetComboBox(f.cboWordZoomY, Fig(Sel(i)).Zoom.Y.ToString)

                Case clsFigure.EFKIND.FFUNC
                    f.SetComboBox(f.cboTDomStart, Fig(Sel(i)).DomainS.ToString)
                    f.SetComboBox(f.cboTDomEnd, Fig(Sel(i)).DomainE.ToString)
                    f.SetComboBox(f.cboTInterval, Fig(Sel(i)).LWidth.ToString)
                    ' For FFUNC, TStr is split into the X and Y expressions, and LWidth is
                    ' shown as the interval.
                    buf = GetStrSplit(Fig(Sel(i)).TStr, FUNC_SPL_CHAR, 2)
                    f.SetComboBox(f.cboFuncX, buf(0))
                    f.SetComboBox(f.cboFuncY, buf(1))
                    f.SetComboBox(f.cboFuncZoomX, Fig(Sel(i)).Scale.X.ToString)
                    f.SetComboBox(f.cboFuncZoomY, Fig(Sel(i)).Scale.Y.ToString)
            End Select
            Select Case Fig(Sel(i)).FKind  ' FFig type. for figures have Stroke tag.
                Case clsFigure.EFKIND.FLINE, clsFigure.EFKIND.FRECTANGLE, clsFigure.EFKIND.FELLIPSE
                    f.SetColorComboBox(f.cboColor, f.lblColor, Fig(Sel(i)).Stroked, Fig(Sel(i)).SColor)
            End Select

            Select Case Fig(Sel(i)).FKind  ' FFig type. for figures have Fill tag.
                Case clsFigure.EFKIND.FLINE, clsFigure.EFKIND.FRECTANGLE, clsFigure.EFKIND.FELLIPSE, clsFigure.EFKIND.FWORD
                    f.SetColorComboBox(f.cboFColor, f.lblFColor, Fig(Sel(i)).Filled, Fig(Sel(i)).FColor)
            End Select
        Next
        ComAct = False
    End Sub

    Private Function ShowDialogFig() As System.Windows.Forms.DialogResult
        '--------------------------------------------------------------
        ' flow     : Show dialog to change the figure parameter.
        ' param in:
        ' param out:
        ' note     :
        ' assume   :
        ' date     : 4 Feb. 2003
        '--------------------------------------------------------------
        ' local variable
        Dim f As Byte = 0               ' temp figure style
        Dim fl As Byte = 0
        Dim ft As Byte = 0              ' mask of figure style
        Dim flt As Byte = 0
        Dim fw As Byte = 0
        Dim fwt As Byte = 0
        Dim i As Integer                ' index of selected figure
        Dim ret As System.Windows.Forms.DialogResult

        ' Boolean to determine whether the string parameters are already saved
        Dim b As Boolean
        ' Boolean to determine whether the function parameters are already saved
        Dim bFunc As Boolean

        Dim tmpP As PointF
        Dim strSplit() As String

        ' Create the figure parameter dialog object

        Using df As New frmFig

            ' Initialize the figure parameter dialog
            Call InitDialogFig(df)

            ' Display the figure parameter dialog
            ret = df.ShowDialog(Me)
            ' Set the parameter to the figures if OK button is pushed
            If ret = DialogResult.OK Then
                ' Check Stroked
                Select Case df.strokeBool
                    ' f starts at 0, and the False cases OR in nothing. That leaves the stroke and
                    ' fill bits at 0, which is the value wanted.
                    Case False : f = (f Or &H0)
                    Case True : f = (f Or clsFigure.STYLE_STROKE)
                End Select

                ' Check Filled
                Select Case df.fillBool
                    Case False : f = (f Or &H0)
                    Case True : f = (f Or clsFigure.STYLE_FILL)
                End Select

                ' Check LeftBorder
                Select Case df.cboLKind.SelectedIndex Mod 2
                    ' SelectedIndex 0..3 packs two bits: Mod 2 gives the left bit (STYLE_DOT1) and
                    ' \ 2 gives the right bit (STYLE_DOT2). Index 3 sets both.
                    Case 0 : f = f And Not clsFigure.STYLE_DOT1
                    Case 1 : f = f Or clsFigure.STYLE_DOT1
                End Select

                ' Check RightBorder
                Select Case df.cboLKind.SelectedIndex \ 2
                    Case 0 : f = f And Not clsFigure.STYLE_DOT2
                    Case 1 : f = f Or clsFigure.STYLE_DOT2
                End Select

                ' Check Curved
                Select Case df.cheCurve.Checked
                    Case False : f = f And Not clsFigure.STYLE_CURVE
                    Case True : f = (f Or clsFigure.STYLE_CURVE)
                End Select

                ' Check Closed
                Select Case df.cheClose.Checked
                    Case False : f = f And Not clsFigure.STYLE_CLOSE
                    Case True : f = (f Or clsFigure.STYLE_CLOSE)
                End Select

                ' Check Unlocked
                Select Case df.cheUnlock.Checked
                    Case False : f = f And Not clsFigure.STYLE_UNL
                    Case True : f = (f Or clsFigure.STYLE_UNL)
                End Select

                ' Invalidate Color
                Select Case df.cboColor.Text
                    ' ft marks which FStyle bits the dialog really set. A control showing
                    ' INDETERMINATESTRING clears its bit, so the figure keeps its own value.
                    Case INDETERMINATESTRING : ft = (ft And Not clsFigure.STYLE_STROKE)
                    Case Else : ft = (ft Or clsFigure.STYLE_STROKE)
                End Select

                ' Invalidate Filled
                Select Case df.cboFColor.Text
                    Case INDETERMINATESTRING : ft = (ft And Not clsFigure.STYLE_FILL)
                    Case Else : ft = (ft Or clsFigure.STYLE_FILL)
                End Select

                ' Invalidate LeftBorder
                Select Case df.cboLKind.Text
                    Case INDETERMINATESTRING : ft = (ft And Not clsFigure.STYLE_DOT1)
                    Case Else : ft = (ft Or clsFigure.STYLE_DOT1)
                End Select

                ' Invalidate RightBorder
                Select Case df.cboLKind.Text
                    Case INDETERMINATESTRING : ft = (ft And Not clsFigure.STYLE_DOT2)
                    Case Else : ft = (ft Or clsFigure.STYLE_DOT2)
                End Select

                ' Invalidate Curved
                Select Case df.cheCurve.CheckState
                    Case CheckState.Indeterminate : ft = (ft And Not clsFigure.STYLE_CURVE)
                    Case Else : ft = (ft Or clsFigure.STYLE_CURVE)
                End Select

                ' Invalidate Closed
                Select Case df.cheClose.CheckState
                    Case CheckState.Indeterminate : ft = (ft And Not clsFigure.STYLE_CLOSE)
                    Case Else : ft = (ft Or clsFigure.STYLE_CLOSE)
                End Select

                ' Invalidate Unlocked
                Select Case df.cheUnlock.CheckState
                    Case CheckState.Indeterminate : ft = (ft And Not clsFigure.STYLE_UNL)
                    Case Else : ft = (ft Or clsFigure.STYLE_UNL)
                End Select

                ' Check LeftArrow
                Select Case df.cboArrow.SelectedIndex Mod 2
                    ' The arrow index uses the same two-bit packing as cboLKind: Mod 2 gives the
                    ' left arrow and \ 2 gives the right.
                    Case 0 : fl = (fl And Not clsFigure.STYLEL_ARROW1)
                    Case 1 : fl = (fl Or clsFigure.STYLEL_ARROW1)
                End Select

                ' Check RightArrow
                Select Case df.cboArrow.SelectedIndex \ 2
                    Case 0 : fl = (fl And Not clsFigure.STYLEL_ARROW2)
                    Case 1 : fl = (fl Or clsFigure.STYLEL_ARROW2)
                End Select

                ' Invalidate LeftArrow
                Select Case df.cboArrow.Text
                    Case INDETERMINATESTRING : flt = (flt And Not clsFigure.STYLEL_ARROW1)
                    Case Else : flt = (flt Or clsFigure.STYLEL_ARROW1)
                End Select

                ' Invalidate RightArrow
                Select Case df.cboArrow.Text
                    Case INDETERMINATESTRING : flt = (flt And Not clsFigure.STYLEL_ARROW2)
                    Case Else : flt = (flt Or clsFigure.STYLEL_ARROW2)
                End Select

                ' Check UseCommand
                Select Case df.cheWordCommand.Checked
                    Case False : fw = (fw And Not clsFigure.STYLEW_COMMAND)
                    Case True : fw = (fw Or clsFigure.STYLEW_COMMAND)
                End Select

                ' Invalidate UseCommand
                Select Case df.cheWordCommand.CheckState
                    Case CheckState.Indeterminate : fwt = (fwt And Not clsFigure.STYLEW_COMMAND)
                    Case Else : fwt = (fwt Or clsFigure.STYLEW_COMMAND)
                End Select

                ' Set the parameter to the figures
                i = 0
                ' Do While re-reads SelNum and i on every pass, and i can be reassigned inside the
                ' FFUNC branch, so a For loop would not behave the same.
                Do While i < SelNum

                    ' Invalidate FStyle
                    Fig(Sel(i)).FStyle = (f Xor Fig(Sel(i)).FStyle) And ft Xor Fig(Sel(i)).FStyle
                    Fig(Sel(i)).FStyleL = (fl Xor Fig(Sel(i)).FStyleL) And flt Xor Fig(Sel(i)).FStyleL
                    Fig(Sel(i)).FStyleW = (fw Xor Fig(Sel(i)).FStyleW) And fwt Xor Fig(Sel(i)).FStyleW

                    ' Invalidate LWidth
                    Select Case Fig(Sel(i)).FKind  ' FFig type. for figures have LWidth tag.
                        Case clsFigure.EFKIND.FLINE, clsFigure.EFKIND.FRECTANGLE, clsFigure.EFKIND.FELLIPSE
                            If df.cboLWidth.Text <> INDETERMINATESTRING Then Fig(Sel(i)).LWidth = GetNumSng(df.cboLWidth.Text, 0.001, 256)
                            ' ToWin32 stores the colour as a Win32 COLORREF integer, not as a
                            ' Color.
                            If df.cboColor.Text <> INDETERMINATESTRING Then Fig(Sel(i)).SColor = ColorTranslator.ToWin32(df.lblColor.BackColor)
                    End Select

                    ' Invalidate FColor
                    Select Case Fig(Sel(i)).FKind  ' for figures have Fill tag.
                        Case clsFigure.EFKIND.FLINE, clsFigure.EFKIND.FRECTANGLE, clsFigure.EFKIND.FELLIPSE, clsFigure.EFKIND.FWORD
                            If df.cboFColor.Text <> INDETERMINATESTRING Then Fig(Sel(i)).FColor = ColorTranslator.ToWin32(df.lblFColor.BackColor)
                    End Select

                    ' Set parameters if it is avairable
                    Select Case Fig(Sel(i)).FKind
                        Case clsFigure.EFKIND.FLINE
                            ' ARROW
                        Case clsFigure.EFKIND.FRECTANGLE 'roundangle
                            ' Get current rate
                            tmpP = Fig(Sel(i)).RoundRate
                            ' Modefied rate if not invalid
                            If df.cboRoundX.Text <> INDETERMINATESTRING Then tmpP.X = GetNumSng(df.cboRoundX.Text, 0, 1)
                            If df.cboRoundY.Text <> INDETERMINATESTRING Then tmpP.Y = GetNumSng(df.cboRoundY.Text, 0, 1)
                            ' Set round rate
                            Fig(Sel(i)).RoundRate = tmpP

                        Case clsFigure.EFKIND.FELLIPSE

                            If df.cboAngleStart.Text <> INDETERMINATESTRING Then Fig(Sel(i)).AngleS = GetModSpan(GetNumSng(df.cboAngleStart.Text, -360, 360), 360)
                            If df.cboAngleEnd.Text <> INDETERMINATESTRING Then Fig(Sel(i)).AngleE = GetModSpan(GetNumSng(df.cboAngleEnd.Text, -360, 360), 360)

                        Case clsFigure.EFKIND.FWORD
                            ' Get working zoom
                            tmpP = Fig(Sel(i)).Zoom
                            ' Set Zoom.X parameter if it is not invalid
                            If df.cboWordZoomX.Text <> INDETERMINATESTRING Then
                                tmpP.X = GetNumSng(df.cboWordZoomX.Text, 0.001, 100)
                            End If
                            ' Set Zoom.Y parameter if it is not invalid
                            If df.cboWordZoomY.Text <> INDETERMINATESTRING Then
                                tmpP.Y = GetNumSng(df.cboWordZoomY.Text, 0.001, 100)
                            End If
                            ' Set Zoom parameter
                            Fig(Sel(i)).Zoom = tmpP
                            ' Set String parameter if it is not invalid

                            If df.cboWord.Text <> INDETERMINATESTRING Then
                                Fig(Sel(i)).TStr = df.cboWord.Text

                                ' b turns True after the first FWORD figure, so only that figure's
                                ' values are written to the ini file as the next defaults.
                                If b = False Then
                                    ini.WriteIni(SEC_NAME, ("String"), Fig(Sel(i)).TStr)
                                End If
                            End If

                            ' Save UseCommand Setting if it is not invalid
                            If df.cheWordCommand.CheckState <> CheckState.Indeterminate Then
                                If b = False Then
                                    ini.WriteIni(SEC_NAME, ("StringCommand"), Fig(Sel(i)).UseCommand)
                                End If
                            End If

                            ' Set FontSize parameter if it is not invalid
                            If df.cboFontSize.Text <> INDETERMINATESTRING Then
                                Fig(Sel(i)).FontSize = GetNumSng(df.cboFontSize.Text, 1, 256)

                                If b = False Then
                                    ini.WriteIni(SEC_NAME, ("StringSize"), Fig(Sel(i)).FontSize)
                                End If
                            End If

                            ' Set Font/FontStyle parameter if it is not invalid
                            If df.cboFont.Text <> INDETERMINATESTRING Or df.cboFontStyle.Text <> INDETERMINATESTRING Then
                                Fig(Sel(i)).FontKind = df.GetComboFontAndFontStyle(Fig(Sel(i)).FontKind)

                                If b = False Then
                                    ini.WriteIni(SEC_NAME, ("StringFont"), CInt(Fig(Sel(i)).FontKind))
                                End If
                            End If

                            b = True

                        Case clsFigure.EFKIND.FFUNC 'function
                            ' Create string array from strings separeted by ";"
                            strSplit = GetStrSplit(Fig(Sel(i)).TStr, FUNC_SPL_CHAR, 2)
                            ' Set either the first or the second parameter that is not invalid
                            If df.cboFuncX.Text <> INDETERMINATESTRING Then strSplit(0) = df.cboFuncX.Text
                            If df.cboFuncY.Text <> INDETERMINATESTRING Then strSplit(1) = df.cboFuncY.Text
                            ' Set Domain parameters
                            Fig(Sel(i)).TStr = strSplit(0) & FUNC_SPL_CHAR & strSplit(1)
                            If df.cboTDomStart.Text <> INDETERMINATESTRING Then Fig(Sel(i)).DomainS = GetNumSng(df.cboTDomStart.Text, -10000, 10000)
                            If df.cboTDomEnd.Text <> INDETERMINATESTRING Then Fig(Sel(i)).DomainE = GetNumSng(df.cboTDomEnd.Text, -10000, 10000)
                            ' Get working zoom
                            tmpP = Fig(Sel(i)).Scale
                            ' Set zoom parameter if it is not invalid
                            If df.cboFuncZoomX.Text <> INDETERMINATESTRING Then
                                tmpP.X = GetNumSng(df.cboFuncZoomX.Text, 0.001, 10000)
                                ' bFunc plays the same role as b: only the first FFUNC figure's
                                ' function settings are saved.
                                If bFunc = False Then
                                    ini.WriteIni(SEC_NAME, ("FunctionScaleX"), tmpP.X)
                                End If
                            End If
                            ' Set zoom parameter if it is not invalid
                            If df.cboFuncZoomY.Text <> INDETERMINATESTRING Then
                                tmpP.Y = GetNumSng(df.cboFuncZoomY.Text, 0.001, 10000)
                                If bFunc = False Then
                                    ini.WriteIni(SEC_NAME, ("FunctionScaleY"), tmpP.Y)
                                End If
                            End If

                            ' Set Zoom parameter
                            Fig(Sel(i)).Scale = tmpP
                            ' Set LWidth parameter if it is not invalid
                            If df.cboTInterval.Text <> INDETERMINATESTRING Then
                                ' For function figures, LWidth is the interval, not a line width,
                                ' so its range differs from the 0.001..256 used for the line width.
                                Fig(Sel(i)).LWidth = GetNumSng(df.cboTInterval.Text, 0.001, 10000)
                                If bFunc = False Then
                                    ini.WriteIni(SEC_NAME, ("FunctionTInterval"), Fig(Sel(i)).LWidth)
                                End If
                            End If

                            Dim fi As Integer
                            fi = Sel(i)

                            Call SetFuncLine(fi)

                            ' Find index of changeparameter.
                            For j As Integer = 0 To SelNum - 1
                                ' Break if found
                                If Sel(j) = fi Then
                                    i = j
                                    Exit For
                                End If
                            Next j
                            bFunc = True

                    End Select

                    ' The area is rechecked for every figure, whether or not any parameter of its
                    ' kind changed.
                    Call Fig(Sel(i)).CheckFigArea()
                    i += 1
                Loop

                Call DrawFig()

                Call SetDirty()
            End If

        End Using ' Release the figure parameter dialog object

        ' Return Value
        ShowDialogFig = ret
    End Function

    Private Function ShowDialogParts() As DialogResult

        '--------------------------------------------------------------
        ' flow     :Show dialog to get the parameters of part canvas
        ' param in:
        ' param out:
        ' note     :
        ' assume   :
        ' date     : 3 Jun. 2003
        '--------------------------------------------------------------
        ' local variable
        Dim idx As Integer
        Dim NewSiz As SizeF             ' the size information of new canvas
        Dim Mov As PointF
        Dim ret As DialogResult
        Dim obj As Object               ' control in the group of position

        ' Set the current size
        ShowDialogParts = DialogResult.Cancel
        Using df As New frmParts
            df.lblSizeOldText.Text = Siz.Width.ToString & "×" & Siz.Height.ToString
            ' Set the current size
            df.txtWidth.Text = Siz.Width.ToString
            df.txtHeight.Text = Siz.Height.ToString

            ' Show dialog and wait
            ret = df.ShowDialog(Me)

            If ret = DialogResult.OK Then
                ' Get the new size
                NewSiz.Width = GetNumSng(df.txtWidth.Text, 0, MAXPARSIZEW)
                NewSiz.Height = GetNumSng(df.txtHeight.Text, 0, MAXPARSIZEH)
                ini.WriteIni(SEC_NAME, ("SizeWidth"), NewSiz.Width)
                ini.WriteIni(SEC_NAME, ("SizeHeight"), NewSiz.Height)

                ' Checked pushed radiobutton at the group of position
                For Each obj In df.grpSize.Controls
                    If obj.GetType Is GetType(RadioButton) Then
                        ' obj is declared As Object, so Checked and Tag are resolved late at run
                        ' time.
                        If obj.Checked Then
                            ' Tag 0..8 is a 3×3 anchor grid: Mod 3 gives the column and \ 3 gives
                            ' the row. Example: Tag 4 (centre) with a width growing from 100 to
                            ' 200 gives Mov.X=50. Shrinking gives a negative move.
                            Select Case CInt(obj.Tag) Mod 3
                                Case 0 : Mov.X = 0
                                Case 1 : Mov.X = (NewSiz.Width - Siz.Width) / 2
                                Case 2 : Mov.X = NewSiz.Width - Siz.Width
                            End Select
                            Select Case CInt(obj.Tag) \ 3
                                Case 0 : Mov.Y = 0
                                Case 1 : Mov.Y = (NewSiz.Height - Siz.Height) / 2
                                Case 2 : Mov.Y = NewSiz.Height - Siz.Height
                            End Select
                        End If
                    End If
                Next

                ' Set the new size and move the figures
                Siz = NewSiz
                For idx = 0 To FigNum - 1
                    Call MoveFig(Mov.X, Mov.Y, idx)
                Next

                Call SetPictureSize()
                Call PaintGrid()
                Call DrawFig()
                Call SetSelPoint()
                Call SetDirty()
            End If
        End Using
        Return ret

    End Function

End Class
