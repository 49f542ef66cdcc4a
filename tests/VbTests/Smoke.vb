Public Class Smoke
    <Fact> Public Sub Runs()
        Assert.True(New Form() IsNot Nothing)
    End Sub
End Class
