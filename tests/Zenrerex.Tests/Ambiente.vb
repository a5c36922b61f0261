Imports Zenrerex

''' <summary>
''' The program prepared as its start prepares it (My.MyApplication.Prepara), in a folder of its own,
''' and databases made and opened as the first-installation wizard makes them.
''' </summary>
Friend Module Ambiente
    Private Pronto As Boolean

    Friend Sub Prepara()
        If Pronto Then Return
        Global.Zenrerex.My.MyApplication.Prepara(Path.Combine(Path.GetTempPath, "zenrerex-test-" & Guid.NewGuid.ToString("N")) & Path.DirectorySeparatorChar)
        Pronto = True
    End Sub

    ''' <summary>A new local database made by CDati.CreaDataBaseBase, logged in as admin/admin.</summary>
    Friend Function NuovoSistema(Optional Nome As String = "prova") As CSistema
        Prepara()
        Dim Errore As New CPocketSell.CErrore
        Dim S As New CSistema With {.NomeSistema = Nome & Guid.NewGuid.ToString("N").Substring(0, 6), .Etichetta = Nome, .Seme = "BASICIT"}
        Assert.True(MMain.DB.CreaDataBaseBase(S, "admin", "admin", True, Errore), Errore.CodiceErrore & " " & Errore.MessaggioErrore)
        Assert.True(S.ApriSistema("admin", "admin", Errore), Errore.CodiceErrore & " " & Errore.MessaggioErrore)
        MMain.NT.Sistema = S
        ' A main window left by an earlier test shows another database.
        MMain.FM = Nothing
        Return S
    End Function

    ''' <summary>Every control inside C, at any depth.</summary>
    Friend Function Discendenti(C As Windows.Forms.Control) As IEnumerable(Of Windows.Forms.Control)
        Return C.Controls.Cast(Of Windows.Forms.Control).SelectMany(Function(x) {x}.Concat(Discendenti(x)))
    End Function
End Module
