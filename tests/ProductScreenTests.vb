<Collection("Screens")>
Public Class ProductScreenTests
    Private Function Open() As dalderixProductData
        Dim F As New dalderixProductData
        F.Show() : Application.DoEvents()
        Return F
    End Function

    Private Sub SaveProduct(ByVal F As dalderixProductData, ByVal No As String, ByVal Name As String, ByVal ParamArray Replies() As MsgBoxResult)
        Click(F.MenuItem11)
        F.TextBox1.Text = No : F.TextBox4.Text = "B" & No : F.TextBox2.Text = Name
        F.TextBox3.Text = "pc" : F.TextBox5.Text = "2.50" : F.TextBox6.Text = "1.00"
        Click(F.MenuItem68, Replies)
    End Sub

    <Fact>
    Public Sub OpensOnEmptyDataFolder()
        Fresh()
        Dim F = Open()
        Assert.Equal(F.MainMenu1, F.Menu)
        Assert.True(F.Panelp2.Visible)
        F.Close()
    End Sub

    <Fact>
    Public Sub NewThenSaveListsProductsInKeyOrder()
        Fresh()
        Dim F = Open()
        SaveProduct(F, "P2", "Tea", MsgBoxResult.Yes)
        Assert.Contains("1/1", F.Text)
        SaveProduct(F, "P1", "Milk", MsgBoxResult.Yes)
        Assert.Contains("1/2", F.Text)
        Dim Lines = ReadRecords("Data\DalderixProductData.txt")
        Assert.Equal(2, Lines.Length)
        Assert.StartsWith("^P1", Lines(0))
        Assert.StartsWith("^P2", Lines(1))
        F.Close()
    End Sub

    <Fact>
    Public Sub RepeatedNumberSaysDataRepeat()
        Fresh()
        Dim F = Open()
        SaveProduct(F, "P1", "Tea", MsgBoxResult.Yes)
        SaveProduct(F, "P1", "Milk", MsgBoxResult.Ok)
        Assert.Equal("Data repeat", Shown.Last)
        Assert.Single(ReadRecords("Data\DalderixProductData.txt"))
        F.Close()
    End Sub
End Class
