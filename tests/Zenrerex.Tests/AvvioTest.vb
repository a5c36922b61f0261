Imports Zenrerex

''' <summary>The start: a database is made from Data/DUMMY.mdb and a user logs in to it.</summary>
Public Class AvvioTest
    <Fact>
    Public Sub NuovoDataBaseEAccesso()
        Dim S As CSistema = Ambiente.NuovoSistema()
        Assert.True(File.Exists(S.PercorsoDataBase))
        Assert.Equal("admin", S.NomeUtente)
        Assert.True(S.Tabella("SELECT * FROM so_tables").Columns.Contains("tablename"))
    End Sub
End Class
