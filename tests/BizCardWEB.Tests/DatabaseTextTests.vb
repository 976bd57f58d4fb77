''' <summary>
''' Japanese text comes back from the database whole through the program's own classes, also text
''' holding characters whose UTF-16 low byte is 0xD8-0xDB (務 U+52D9, 勘 U+52D8), which the ODBC driver
''' once counted short (db/odbc-driver.sh): the seeded user demo / text01.
''' </summary>
Public Class DatabaseTextTests

    <Fact>
    Public Sub TextWithSurrogateLikeLowBytesReadsBackWhole()
        Dim connection As clsDBConnection = OpenDatabase()
        Dim table As New clsDataTable(ADM.tableName, connection)
        table.DBSelect(table.createWhere(New Dictionary(Of String, String) From {{"sOrgaID", "demo"}, {"sSyainNo", "text01"}}))
        Dim row As Dictionary(Of String, String) = table.getRow2dc()
        connection.DBClose()
        Assert.Equal("総務部", row("sBusho"))
        Assert.Equal("勘定", row("sNameSei"))
        Assert.Equal("務", row("sNameMei"))
    End Sub
End Class
