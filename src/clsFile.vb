''' <summary>
''' Holds the current document path and runs a timer for periodic auto-save, every five minutes
''' unless an interval is given. On each tick it settles a backup path once and raises Tick with it
''' for the handler to write. That path is the file name plus .bak, or an untitled name under a
''' backup folder in the application's startup folder, with # added until no existing file has the
''' name. Setting FName, or disposing, deletes that backup if it exists; setting FName also clears
''' the path so the next tick picks a new one. GetTitle gives the name without its folder or last
''' extension (a.b.txt gives a.b), or Untitled when the name is empty.
''' </summary>
Public Class clsFile
    Implements IDisposable

    Private Const UNTITLEDSTRING = "Untitled"
    Private Const BACKUPFOLDER = "backup"
    Private fn As String = "" '現在管理を行っているファイル名
    Private fnbk As String = "" 'バックアップ生成用
    Private ext As String = "" '拡張子
    Const DEFAUTOSAVEINTERVAL = 5 * 60 * 1000 '自動保存機能のデフォルト（５分）
    Private WithEvents tmr As Timer
    Public Event Tick(ByVal sender As Object, ByVal e As System.EventArgs, ByRef sstr As String)
    Public Sub New(ByRef ifn As String, ByVal iinterval As Integer, ByRef iext As String)
        fn = ifn : ext = iext
        tmr = New Timer : tmr.Interval = iinterval : tmr.Start()
    End Sub
    Public Sub New(ByRef ifn As String, ByRef iext As String)
        fn = ifn : ext = iext
        tmr = New Timer : tmr.Interval = DEFAUTOSAVEINTERVAL : tmr.Start()
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        tmr.Stop() : tmr.Dispose() : KillBackup()
    End Sub
    Private Sub tmr_Tick(sender As Object, e As EventArgs) Handles tmr.Tick
        MakeBackupName()
        RaiseEvent Tick(sender, e, Me.fnbk)
    End Sub
    Private Sub MakeBackupName()
        If fnbk = "" Then
            Dim sb As String
            If fn = "" Then sb = Application.StartupPath & "\" & BACKUPFOLDER & "\" & UNTITLEDSTRING & "." & ext & ".bak" Else sb = fn & ".bak"
            While Dir(sb, vbNormal) <> ""
                sb = sb & "#"
            End While
            fnbk = sb
        End If
    End Sub
    Private Sub KillBackup()
        If fnbk <> "" Then
            Dim sb As String
            sb = Dir(fnbk, vbNormal)
            If sb <> "" Then
                Try
                    Kill(fnbk)
                Catch
                End Try
            End If
        End If
    End Sub
    Public Function GetTitle() As String
        GetTitle = ""
        Dim sb As String = Me.FName
        If sb <> "" Then
            If Right(sb, 1) <> "\" Then GetTitle = Mid(sb, InStrRev(sb, "\") + 1)
        End If
        If GetTitle = "" Then
            GetTitle = UNTITLEDSTRING
        Else
            Dim dotPos As Integer = InStrRev(GetTitle, ".")
            If dotPos > 1 Then GetTitle = Left(GetTitle, dotPos - 1)
        End If
    End Function
    Public Property FName() As String
        Get
            Return fn
        End Get
        Set(value As String)
            'fnがnew stringでアサインの場合、既存のバックアップは消してしまう
            KillBackup() : fnbk = "" : fn = value
        End Set
    End Property
End Class
