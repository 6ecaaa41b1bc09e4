''' <summary>
''' Checks how fileInfo splits a path at its last backslash and builds the tool options from its
''' flags.
''' </summary>
Public Class FileInfoTests
    <Fact>
    Public Sub TellsPathPartsOptionsAndFlags()
        Dim Item As New ListViewItem("b.vt")
        Item.Checked = True
        Dim full As New fileInfo(Item, "C:\a\b.vt", True, False, True)
        Assert.Equal("C:\a\", full.getPathOnly())
        Assert.Equal("b.vt", full.getFileOnly())
        Assert.Equal("-lzh -nopbm", full.getArgs())
        ' Four digits. The checked item with compression and no-PBM set gives 1011; the unchecked
        ' one with nothing set gives 0000.
        Assert.Equal("1011", full.getBools())

        Dim bare As New fileInfo(New ListViewItem("b.vt"), "b.vt", False, False, False)
        Assert.Equal("", bare.getPathOnly())
        Assert.Equal("b.vt", bare.getFileOnly())
        Assert.Equal("-rle", bare.getArgs())
        Assert.Equal("0000", bare.getBools())

        Assert.Equal("-lzh -sp -nopbm", New fileInfo(Item, "b.vt", True, True, True).getArgs())
    End Sub
End Class
