Public Class ModelTests

    <Fact>
    Public Sub Version2CommandFontTextOpensAsCommandText()
        Dim fn As String = Harness.TempFile("dpr")
        File.WriteAllText(fn, "DataVersion 2" & vbCrLf & "400 400" & vbCrLf & "1" & vbCrLf & "4" & vbCrLf & "50 50 1 0 0 1" & vbCrLf & "0" & vbCrLf &
                          "x^{2}" & vbCrLf & "40 17" & vbCrLf & "1 1" & vbCrLf & "255" & vbCrLf & "0" & vbCrLf)
        Using h As New Harness()
            h.Run("SetNewOpen", fn)
            Dim w As clsFigure = Assert.Single(h.Figs)
            ' font 17 was the command font before version 3, as &H27 was before version 5
            Assert.Equal(clsPSFont.EFONT.Times_R, w.FontKind)
            Assert.True(w.UseCommand)
        End Using
        File.Delete(fn)
    End Sub
End Class
