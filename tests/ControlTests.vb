Imports System.Collections.Specialized
Imports System.Web.UI
Imports WELNONO

Public Class ControlTests
    <Fact>
    Public Sub GridTakesItsPostedRowsAndDeletedKeysBackAfterAPostback()
        Dim objGrid As New Grid With {.ID = "GRDNomineeDetails"}
        objGrid.GetGridXml = "<ROWS><ROW><NominID>N01</NominID></ROW></ROWS>"
        ' LoadPostData reads the form keys made of the grid's ID plus "$XML" and "$DEL". The test
        ' expects the posted XML to replace the one set before it, and the delete list to be kept
        ' exactly as posted, trailing bar included.
        Dim colForm As New NameValueCollection From {
            {"GRDNomineeDetails$XML", "<ROWS><ROW><NominID>N02</NominID><NominReln>Son</NominReln></ROW><ROW><NominID>N03</NominID><NominReln>Wife</NominReln></ROW></ROWS>"},
            {"GRDNomineeDetails$DEL", "N01|"}}
        CType(objGrid, IPostBackDataHandler).LoadPostData("GRDNomineeDetails", colForm)
        Assert.Equal(colForm("GRDNomineeDetails$XML"), objGrid.GetGridXml)
        Assert.Equal("N01|", objGrid.GetDelRows)
        ' The two ROW elements in the posted XML give a count of 2, and ClearGrid brings it back
        ' to 0.
        Assert.Equal(2, objGrid.GetRecCnt)
        objGrid.ClearGrid()
        Assert.Equal(0, objGrid.GetRecCnt)
    End Sub
End Class
