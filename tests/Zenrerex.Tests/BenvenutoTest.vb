Imports System.Windows.Forms
Imports Zenrerex

''' <summary>The welcome page configured in Options (Settings D-One) and its action boxes, as the main window shows them.</summary>
Public Class BenvenutoTest

    ''' <summary>A database with a section on table info, the main window shown, and the welcome page
    ''' set in the Options page's welcome rows: a title and box 1, a new card of table info.</summary>
    Private Function Configura() As FMain
        Dim S As CSistema = Ambiente.NuovoSistema()
        Using C = S.CN.CreateCommand()
            C.CommandText = "INSERT INTO so_forms (gguid,tid,eli,arc,ind,displayable,clienttype,tablename,param,formlabel,formtype,formgroup,formicon,barbutton,ut,uta,exp,gguidp,tap,dsp,dsc,utc) VALUES (?,0,0,0,1,7,7,'info','',?,?,'',1,0,'','','','','','','','')"
            C.Parameters.AddWithValue("g", Guid.NewGuid.ToString) : C.Parameters.AddWithValue("l", "Clienti") : C.Parameters.AddWithValue("t", CInt(CDati.TipoModulo.Anagrafica))
            C.ExecuteNonQuery()
        End Using
        ' The welcome rows (Settings D-One tab) are shown to a distributor's account, whose custom data from the server lists the database's seed.
        MMain.NT.AccountMCP("locale") = New CPocketSell.CSettaggi With {.NomeAccount = "locale"}
        MMain.NT.AccountMCP("locale").CustomData("SEED") = New Newtonsoft.Json.Linq.JArray(S.Seme)
        MMain.NT.AccountAttuale = "locale"
        MMain.FM = New FMain
        MMain.FM.Show() : Application.DoEvents()
        MMain.FM.ApriOpzioni()
        Dim O As COpzioni = MMain.FM.PaginaOpzioni
        O.ContenitoreTAB.SelectedTabPage = O.XtraTabPage18
        Application.DoEvents()
        Dim Righe = O.CEditorSettaggi2.category1.ChildRows
        Righe.First(Function(R) R.Tag Is Nothing AndAlso R.Properties.Caption = MMain.NT.TR("TITLE")).Properties.Value = "Benvenuti"
        For Each R In Righe.Where(Function(X) TypeOf X.Tag Is Object() AndAlso X.Tag(0) = 1)
            Select Case R.Tag(1)
                Case "1" : R.Properties.Value = "Nuovo cliente"
                Case "4" : R.Properties.Value = MMain.DB.ElencoAzioniBenvenuto(CBoxBenvenuto.TipoAzione.NuovaScheda)
                Case "5" : R.Properties.Value = "info"
            End Select
        Next
        O.SimpleButton4.PerformClick()
        Application.DoEvents()
        Return MMain.FM
    End Function

    ' The title and box set in Options are saved, read back at the next login, and shown by the welcome entry.
    <Fact>
    Public Sub BenvenutoConfiguratoMostraTitoloEBox()
        Dim F = Configura()
        Try
            Dim S2 As New CSistema With {.NomeSistema = MMain.NT.Sistema.NomeSistema, .StringaDataBase = MMain.NT.Sistema.StringaDataBase, .PercorsoDataBase = MMain.NT.Sistema.PercorsoDataBase}
            Dim E As New CPocketSell.CErrore
            Assert.True(S2.ApriSistema("admin", "admin", E), E.MessaggioErrore)
            Assert.Equal("Benvenuti", S2.TitoloBenvenuto)
            Assert.Equal("Nuovo cliente", S2.BoxBenvenuto(0)("T").ToString)
            S2.CN.Close()
            ' The save rebuilt the menu with the welcome entry first and opened it.
            Assert.Equal(MMain.NT.TR("WELCOME"), F.VociMenu.First.Etichetta)
            Dim B = Assert.IsType(Of CBenvenuto)(F.ContenitoreTAB.SelectedTabPage.Controls(0))
            Assert.Equal("Benvenuti", B.Label1.Text)
            ' Box 1 is shown in the strip's first column, which takes the whole width; box 2 is empty and hidden.
            Assert.True(B.PanelControl3.Visible AndAlso B.PanelControl3.Width > B.Width / 2, B.PanelControl3.Bounds.ToString)
            Assert.False(B.PanelControl2.Visible)
            Assert.Equal("Nuovo cliente", B.CBoxBenvenuto1.Label1.Text)
        Finally
            F.Dispose()
        End Try
    End Sub

    ' Clicking a "new card" box opens a new card of its table.
    <Fact>
    Public Sub BoxNuovaSchedaApreScheda()
        Dim F = Configura()
        Try
            Dim Prima As Integer = MMain.FormAttivi.Count
            Dim B As CBenvenuto = F.ContenitoreTAB.SelectedTabPage.Controls(0)
            B.CBoxBenvenuto1.Label1.GetType.GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(B.CBoxBenvenuto1.Label1, {EventArgs.Empty})
            Application.DoEvents()
            Assert.Equal(Prima + 1, MMain.FormAttivi.Count)
            Assert.Equal("info", Assert.IsType(Of CDettaglioMobile)(MMain.FormAttivi.Last.Controls(0)).TabellaDB.NomeTabella)
            Assert.True(MMain.FormAttivi.Last.Visible)
        Finally
            For Each D In MMain.FormAttivi.ToList : D.Dispose() : Next
            MMain.FormAttivi.Clear()
            F.Dispose()
        End Try
    End Sub

    ' A guide video stored without its Easy flag: the Settings D-One page saves, and keeps the video.
    <Fact>
    Public Sub VideoSenzaEasySalvato()
        Dim S As CSistema = Ambiente.NuovoSistema()
        S.Video.Add(Newtonsoft.Json.Linq.JObject.Parse("{""tablename"":""info"",""key"":""k1"",""description"":""guida"",""system"":1,""device"":1,""event"":1}"))
        MMain.NT.AccountMCP("locale") = New CPocketSell.CSettaggi With {.NomeAccount = "locale"}
        MMain.NT.AccountAttuale = "locale"
        MMain.FM = New FMain
        Dim E As New CPocketSell.CErrore
        Using F As New Form, C As New CEditorSettaggiLANVEBEX
            F.Controls.Add(C) : F.Show()
            Assert.True(C.CaricaSettaggi(E) AndAlso C.Salva(E), E.MessaggioErrore)
        End Using
        MMain.FM.Dispose()
        Assert.Equal("k1", S.Video.Single()("key").ToString)
    End Sub
End Class
