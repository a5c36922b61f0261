Imports Zenrerex

''' <summary>The main screens open as the program opens them: FMain after login, the Options page with its tabs, a section and a new card.</summary>
Public Class SchermateTest
    <Fact>
    Public Sub SchermatePrincipali()
        Dim S As CSistema = Ambiente.NuovoSistema()
        ' A section on table info, as the Forms tab stores it.
        Using C = S.CN.CreateCommand()
            C.CommandText = "INSERT INTO so_forms (gguid,tid,eli,arc,ind,displayable,clienttype,tablename,param,formlabel,formtype,formgroup,formicon,barbutton,ut,uta,exp,gguidp,tap,dsp,dsc,utc) VALUES (?,0,0,0,1,7,7,'info','',?,?,'',1,0,'','','','','','','','')"
            C.Parameters.AddWithValue("g", Guid.NewGuid.ToString) : C.Parameters.AddWithValue("l", "Clienti") : C.Parameters.AddWithValue("t", CInt(CDati.TipoModulo.Anagrafica))
            C.ExecuteNonQuery()
        End Using
        ' FSplash leaves the account it logged in with as the current one.
        MMain.NT.AccountMCP("locale") = New CPocketSell.CSettaggi With {.NomeAccount = "locale"}
        MMain.NT.AccountAttuale = "locale"
        MMain.FM = New FMain
        Dim F As FMain = MMain.FM
        F.Show()
        Try
            System.Windows.Forms.Application.DoEvents()
            ' Loaded: the main layout replaced the loading panel, the status reads Ready and the section opened.
            Assert.True(F.TableLayoutPanel1.Visible)
            Assert.Equal(MMain.NT.TR("READY"), F.NavButton2.Caption)
            Dim Sezione = Assert.IsType(Of CAnagrafica)(F.ContenitoreTAB.SelectedTabPage.Controls(0))
            Assert.Equal("Clienti", F.VociMenu.Single.Modulo.EtichettaModulo)

            ' The Options button's handler; each tab shows its editor without an error in the status bar.
            F.ApriOpzioni()
            Dim O As COpzioni = F.PaginaOpzioni
            Assert.Same(O.PaginaTAB, F.ContenitoreTAB.SelectedTabPage)
            Assert.Equal(MMain.NT.TR("OPTIONS"), O.Label1.Text)
            For Each P As DevExpress.XtraTab.XtraTabPage In O.ContenitoreTAB.TabPages
                O.ContenitoreTAB.SelectedTabPage = P
                System.Windows.Forms.Application.DoEvents()
                Assert.True(P.Controls(0).Visible, P.Text)
                Assert.Equal(MMain.NT.TR("READY"), F.NavButton2.Caption)
            Next
            Assert.Contains(O.ContenitoreTAB.TabPages.Cast(Of DevExpress.XtraTab.XtraTabPage), Function(P) P.Text = MMain.NT.TR("SETTINGS") AndAlso TypeOf P.Controls(0) Is CEditorSettaggi)

            ' The section's New button opens a new card of its table.
            Dim Prima As Integer = MMain.FormAttivi.Count
            F.ContenitoreTAB.SelectedTabPage = Sezione.PaginaTAB
            Sezione.SimpleButton2.PerformClick()
            System.Windows.Forms.Application.DoEvents()
            Assert.Equal(Prima + 1, MMain.FormAttivi.Count)
            Dim Scheda = Assert.IsType(Of CDettaglioMobile)(MMain.FormAttivi.Last.Controls(0))
            Assert.Equal("info", Scheda.TabellaDB.NomeTabella)
            Assert.True(MMain.FormAttivi.Last.Visible)
        Finally
            For Each D In MMain.FormAttivi.ToList : D.Dispose() : Next
            MMain.FormAttivi.Clear()
            F.Dispose()
        End Try
    End Sub
End Class
