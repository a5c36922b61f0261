' Keeps the open tab pages of the main form in step with a record that has just been saved or
' received, and manages extra items in a popup bar menu. AggiornaAnagrafiche refreshes the
' record's title and menu caption, then walks the tab pages: views, dashboards and web views
' refresh themselves. For a matching record list it either reloads the whole grid source, when the
' module has an FSQLV query, or patches or appends the DataTable row whose gguid equals the
' record's. File, image and signature fields also fill companion file_ and thumb_ columns. The
' popup helpers share BottoniMenuPop: the two Aggiungi functions build items and can record them
' there, and ResettaPopMenu removes every recorded item from BM and empties the list.
Imports System.IO
Imports DevExpress.Utils
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraSpreadsheet.Commands
Imports Newtonsoft.Json

Partial Friend Class FMain
    Inherits XtraForm

    ''' <summary>
    ''' Returns True on both the normal path and the catch path, so a caller learns of a failure
    ''' only through errore. errore is reset first and, on an exception, gets code E107 with the
    ''' table name in front of the message.
    ''' </summary>
    Public Function AggiornaAnagrafiche(Dettaglio As IDettaglio, ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        ' Declared outside the Try so the catch block can put the table name into the error
        ' message; it stays empty if the failure happens before the name is read.
        Dim NomeTabella As String = ""
        ' Holds the grid view of the matching record list once one is found, so the catch block
        ' can call EndDataUpdate on it.
        Dim Tabella As DevExpress.XtraGrid.Views.Grid.GridView = Nothing
        Try
            If Not IsNothing(Dettaglio.TabellaDB) Then
                'i campi sono delle chiavi di un dizionario. Risulta più semplice vederle come elenco
                Dim elecampi As New List(Of String)(Dettaglio.ElencoCampi.Keys)

                'L'aggiornamento avviene solo se è presente la tabella
                NomeTabella = Dettaglio.TabellaDB.NomeTabella

                'Aggiorno l'etichetta
                Dettaglio.Etichetta = DB.CreaTitolo(NT.Sistema, Dettaglio)

                'Aggiorno l'etichetta nel vociMenù (serve ad aggiornare l'accordion per il cambio di lingua)
                If Not IsNothing(Dettaglio.VoceMenu) Then Dettaglio.VoceMenu.Text = Dettaglio.Etichetta

                'Non so da quale tavola aggiornare. Aggiorno i grid che trovo
                For Each pagina As DevExpress.XtraTab.XtraTabPage In ContenitoreTAB.TabPages
                    ' Only the first child control of each tab page is examined, and pages whose
                    ' first child is not an IPagina are skipped. The branches are tried in order,
                    ' so a CVista, CDashBoard or CWebView never reaches the record-list branch,
                    ' and every dashboard is refreshed whatever the table.
                    If CType(pagina, System.Windows.Forms.Control).Controls.Count > 0 AndAlso TypeOf CType(pagina, System.Windows.Forms.Control).Controls(0) Is IPagina Then
                        Dim cnt As IPagina = CType(pagina, System.Windows.Forms.Control).Controls(0)
                        If TypeOf cnt Is CVista Then
                            'la vista è composta da più vistaDB
                            Dim vista = DirectCast(cnt, CVista)
                            ' Both the lookup and the refresh use the lower-cased table name, so
                            ' ElencoTabelle is expected to hold lower-case names; a view that does
                            ' not list the table is left alone.
                            If vista.ElencoTabelle.Contains(LCase(NomeTabella)) Then vista.Aggiorna(LCase(NomeTabella))
                        ElseIf TypeOf cnt Is CDashBoard Then
                            'Per la dashboard bisogna aggiornare solo i dati non la struttura (anche se non è possibile modificarla)
                            DirectCast(cnt, CDashBoard).AggiornaDati(NomeTabella)
                        ElseIf TypeOf cnt Is CWebView Then
                            ' Unlike the other branches this comparison is case-sensitive, so a
                            ' web view whose module table differs from NomeTabella only in letter
                            ' case is not refreshed.
                            If DirectCast(cnt, CWebView).VoceMenu.Modulo.NomeTabella = NomeTabella Then
                                DirectCast(cnt, CWebView).Aggiorna(NomeTabella)
                            End If
                            'un comportamento standard prevede un allineamento dei dati direttamente al datasource della griglia
                        ElseIf LCase(cnt.VoceMenu.Modulo.NomeTabella) = LCase(Dettaglio.TabellaDB.NomeTabella) AndAlso TypeOf cnt Is CAnagrafica Then
                            ' Reached only for a CAnagrafica page whose module table equals the
                            ' record's table ignoring case; the loop goes on afterwards, so every
                            ' such page is updated, not just the first one found.
                            Dim v = DirectCast(cnt, CAnagrafica)
                            ' Stored in the outer variable so the BeginDataUpdate and
                            ' EndDataUpdate pairs below, and the catch block, act on this grid
                            ' view.
                            Tabella = v.Tabella.VistaGriglia
                            'Se c'è un sql "view", non è possibile inviare un aggiornamento per cui sostituisco tutta la struttura
                            Dim ModificaStandard As Boolean = False
                            ' A non-empty FSQLV parameter means the module is shown through its
                            ' own query, so its rows are not patched one at a time and the grid
                            ' source is rebuilt by rerunning the menu item's SQL string. A missing
                            ' key and an empty value both take the row-level path.
                            If cnt.VoceMenu.Modulo.Parametri.ContainsKey("FSQLV") AndAlso cnt.VoceMenu.Modulo.Parametri.Item("FSQLV") <> "" Then
                                'ricreo il datasource
                                v.Tabella.Griglia.DataSource = NT.Sistema.Tabella(cnt.VoceMenu.StringaSQL)
                                ' Keeps CTabella1 pointing at the same new DataTable as the grid,
                                ' so both see the reloaded data.
                                v.CTabella1.TabellaDati = v.Tabella.Griglia.DataSource
                                'eseguo un aggiornamento (non standard).
                                'Non devo modificare i dati ma un lancio post aggiornamentoanagrafica è in linea con il contesto
                                PostAggiornamentoAnagrafica(v)
                                ' Setting the flag skips the row patching below, and with it the
                                ' second PostAggiornamentoAnagrafica call, so the post step runs
                                ' once on either path.
                                ModificaStandard = True
                            End If

                            If Not ModificaStandard Then
                                ' The grid's data source is used as a DataTable here; the rows
                                ' found and any new row all belong to it.
                                Dim dt As DataTable = v.Tabella.Griglia.DataSource
                                ' Finds the rows carrying the record's key with a DataTable filter
                                ' expression; for a GGUID of abc the filter reads gguid='abc'.
                                ' Zero rows leads to the insert step further down, while one or
                                ' more rows are overwritten field by field.
                                Dim ListaRighe = dt.Select("gguid='" + Dettaglio.GGUID + "'")
                                'Aggiorno la tabella dati
                                If ListaRighe.Count > 0 Then
                                    ' Collects the file_ and thumb_ column names written so far; a
                                    ' field whose own column name is already in the list is not
                                    ' written again. The list is shared by all matching rows of
                                    ' this update.
                                    Dim CampiImmagine As New List(Of String)

                                    'Provo ad aggiornare questa riga per prima (mantenendo questa riga come la più recente)
                                    Tabella.BeginDataUpdate()
                                    For Each riga As DataRow In ListaRighe
                                        For Each c As String In elecampi
                                            ' Separator, button and Html fields have no data
                                            ' column and are skipped. And does not short-circuit,
                                            ' so every part of this test is evaluated for each
                                            ' field.
                                            If Not CampiImmagine.Contains(Dettaglio.ElencoCampi.Item(c).NomeCampo) And Not Dettaglio.ElencoCampi.Item(c).TipoCampo = CDati.TipoCampo.Separatore And Not Dettaglio.ElencoCampi.Item(c).TipoCampo = CDati.TipoCampo.Pulsante And Not Dettaglio.ElencoCampi.Item(c).TipoCampo = CDati.TipoCampo.Html Then
                                                'Se arrivo qui, non è presente un pulsante o altro ed ha un conttollo associato. lo aggiorno.
                                                If Not IsNothing(Dettaglio.ElencoCampi.Item(c).ValoreCampo()) Then
                                                    ' For a file field the raw JSON text goes into the
                                                    ' field's own column and the file name taken from
                                                    ' the nomefile entry goes into the companion file_
                                                    ' column; a JSON null gives an empty file_ value.
                                                    If Dettaglio.ElencoCampi.Item(c).TipoCampo = CDati.TipoCampo.File Then
                                                        Dim f As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Dettaglio.ElencoCampi.Item(c).ValoreCampo)
                                                        CampiImmagine.Add("file_" + Dettaglio.ElencoCampi.Item(c).NomeCampo)
                                                        riga(Dettaglio.ElencoCampi.Item(c).NomeCampo) = Dettaglio.ElencoCampi.Item(c).ValoreCampo()
                                                        If Not IsNothing(f) Then
                                                            ' Only the NomeFileCompleto part of the split path
                                                            ' is stored. A JSON object without a nomefile key
                                                            ' throws, which ends the whole update with E107.
                                                            riga("file_" + Dettaglio.ElencoCampi.Item(c).NomeCampo) = NT.SmontaPercorso(CStr(f("nomefile"))).NomeFileCompleto
                                                        Else
                                                            riga("file_" + Dettaglio.ElencoCampi.Item(c).NomeCampo) = ""
                                                        End If
                                                    ElseIf Dettaglio.ElencoCampi.Item(c).TipoCampo = CDati.TipoCampo.Immagine Then
                                                        ' For an image field only the thumb_ column is
                                                        ' written; the field's own column is not assigned in
                                                        ' this branch. The thumbnail comes from the editing
                                                        ' control when there is one, otherwise from the
                                                        ' stored file.
                                                        Dim f As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Dettaglio.ElencoCampi.Item(c).ValoreCampo)
                                                        If Not IsNothing(f) Then
                                                            'stessa routine sulla creazione nuova riga
                                                            If Not IsNothing(Dettaglio.ElencoCampi.Item(c).Controllo) Then
                                                                ' The thumb_ name is recorded before the control
                                                                ' type is tested, so it is recorded even when the
                                                                ' control is neither CImmagine nor CRigaVerticale
                                                                ' and nothing is written.
                                                                CampiImmagine.Add("thumb_" + Dettaglio.ElencoCampi.Item(c).NomeCampo)
                                                                If TypeOf Dettaglio.ElencoCampi.Item(c).Controllo Is CImmagine Then
                                                                    If Not IsNothing(DirectCast(Dettaglio.ElencoCampi.Item(c).Controllo, CImmagine).TextEdit1.Image) Then
                                                                        Using stream As New MemoryStream()
                                                                            Dim img As System.Drawing.Image = DirectCast(Dettaglio.ElencoCampi.Item(c).Controllo, CImmagine).TextEdit1.Image
                                                                            ' The picture is scaled to fit a DimensioneThumb by
                                                                            ' DimensioneThumb box and saved in the format
                                                                            ' NT.TipoImmagine picks for it, so the column
                                                                            ' receives encoded image bytes rather than an Image
                                                                            ' object.
                                                                            img = NT.ScalaImmagine(img, NT.Sistema.DimensioneThumb, NT.Sistema.DimensioneThumb, False)
                                                                            img.Save(stream, NT.TipoImmagine(img))
                                                                            riga("thumb_" + Dettaglio.ElencoCampi.Item(c).NomeCampo) = stream.ToArray()
                                                                        End Using
                                                                    Else
                                                                        ' When the control shows no picture the thumbnail is
                                                                        ' cleared to DBNull instead of keeping the old one.
                                                                        riga("thumb_" + Dettaglio.ElencoCampi.Item(c).NomeCampo) = DBNull.Value
                                                                    End If
                                                                ElseIf TypeOf Dettaglio.ElencoCampi.Item(c).Controllo Is Zenrerex.CRigaVerticale Then
                                                                    ' Same thumbnail steps as above, taking the picture
                                                                    ' from the Immagine property of a vertical-row
                                                                    ' control.
                                                                    If Not IsNothing(DirectCast(Dettaglio.ElencoCampi.Item(c).Controllo, CRigaVerticale).Immagine) Then
                                                                        Using stream As New MemoryStream()
                                                                            Dim img As System.Drawing.Image = DirectCast(Dettaglio.ElencoCampi.Item(c).Controllo, CRigaVerticale).Immagine
                                                                            img = NT.ScalaImmagine(img, NT.Sistema.DimensioneThumb, NT.Sistema.DimensioneThumb, False)
                                                                            img.Save(stream, NT.TipoImmagine(img))
                                                                            riga("thumb_" + Dettaglio.ElencoCampi.Item(c).NomeCampo) = stream.ToArray()
                                                                        End Using
                                                                    Else
                                                                        riga("thumb_" + Dettaglio.ElencoCampi.Item(c).NomeCampo) = DBNull.Value
                                                                    End If
                                                                End If
                                                            Else
                                                                CampiImmagine.Add("thumb_" + Dettaglio.ElencoCampi.Item(c).NomeCampo)
                                                                ' With no control, the bytes are fetched through the
                                                                ' gguidfile entry of the JSON value; if nothing
                                                                ' comes back, the previous thumb_ value stays. A
                                                                ' missing gguidfile key throws and ends the update
                                                                ' with E107.
                                                                Dim buff As Byte() = DB.RecuperaFile(NT.Sistema, "", CStr(f("gguidfile")))
                                                                If Not IsNothing(buff) Then riga("thumb_" + Dettaglio.ElencoCampi.Item(c).NomeCampo) = buff
                                                            End If
                                                        Else
                                                            ' A JSON null value clears the thumbnail.
                                                            riga("thumb_" + Dettaglio.ElencoCampi.Item(c).NomeCampo) = Nothing
                                                        End If
                                                    ElseIf Dettaglio.ElencoCampi.Item(c).TipoCampo = CDati.TipoCampo.Firma Then
                                                        ' Signature fields follow the image steps, with
                                                        ' CFirma as the control type; here the thumb_ name
                                                        ' is recorded only in the branch without a control.
                                                        Dim f As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Dettaglio.ElencoCampi.Item(c).ValoreCampo)
                                                        If Not IsNothing(f) Then
                                                            'stessa routine sulla creazione nuova riga
                                                            If Not IsNothing(Dettaglio.ElencoCampi.Item(c).Controllo) Then
                                                                If TypeOf Dettaglio.ElencoCampi.Item(c).Controllo Is Zenrerex.CFirma Then
                                                                    If Not IsNothing(DirectCast(Dettaglio.ElencoCampi.Item(c).Controllo, CFirma).TextEdit1.Image) Then
                                                                        Using stream As New MemoryStream()
                                                                            Dim img As System.Drawing.Image = DirectCast(Dettaglio.ElencoCampi.Item(c).Controllo, CFirma).TextEdit1.Image
                                                                            img = NT.ScalaImmagine(img, NT.Sistema.DimensioneThumb, NT.Sistema.DimensioneThumb, False)
                                                                            img.Save(stream, NT.TipoImmagine(img))
                                                                            riga("thumb_" + Dettaglio.ElencoCampi.Item(c).NomeCampo) = stream.ToArray()
                                                                        End Using
                                                                    Else
                                                                        riga("thumb_" + Dettaglio.ElencoCampi.Item(c).NomeCampo) = DBNull.Value
                                                                    End If
                                                                ElseIf TypeOf Dettaglio.ElencoCampi.Item(c).Controllo Is Zenrerex.CRigaVerticale Then
                                                                    If Not IsNothing(DirectCast(Dettaglio.ElencoCampi.Item(c).Controllo, CRigaVerticale).Immagine) Then
                                                                        Using stream As New MemoryStream()
                                                                            Dim img As System.Drawing.Image = DirectCast(Dettaglio.ElencoCampi.Item(c).Controllo, CRigaVerticale).Immagine
                                                                            img = NT.ScalaImmagine(img, NT.Sistema.DimensioneThumb, NT.Sistema.DimensioneThumb, False)
                                                                            img.Save(stream, NT.TipoImmagine(img))
                                                                            riga("thumb_" + Dettaglio.ElencoCampi.Item(c).NomeCampo) = stream.ToArray()
                                                                        End Using
                                                                    Else
                                                                        riga("thumb_" + Dettaglio.ElencoCampi.Item(c).NomeCampo) = DBNull.Value
                                                                    End If
                                                                End If
                                                            Else
                                                                CampiImmagine.Add("thumb_" + Dettaglio.ElencoCampi.Item(c).NomeCampo)
                                                                Dim buff As Byte() = DB.RecuperaFile(NT.Sistema, "", CStr(f("gguidfile")))
                                                                If Not IsNothing(buff) Then riga("thumb_" + Dettaglio.ElencoCampi.Item(c).NomeCampo) = buff
                                                            End If
                                                        Else
                                                            riga("thumb_" + Dettaglio.ElencoCampi.Item(c).NomeCampo) = Nothing
                                                        End If
                                                    Else
                                                        ' Plain fields: for a non-date field a DBNull value
                                                        ' leaves the current cell unchanged, while a date
                                                        ' field is always copied, DBNull included, so only
                                                        ' dates can be cleared this way.
                                                        If Dettaglio.ElencoCampi.Item(c).TipoCampo <> CDati.TipoCampo.Data Then
                                                            If Not IsDBNull(Dettaglio.ElencoCampi.Item(c).ValoreCampo) Then
                                                                ' When the cell already holds a Double the value
                                                                ' goes through Val, which reads the leading number
                                                                ' with a dot as decimal mark: 12.5 gives 12.5, 12,5
                                                                ' gives 12 and abc gives 0.
                                                                If TypeOf riga(Dettaglio.ElencoCampi.Item(c).NomeCampo) Is Double Then
                                                                    riga(Dettaglio.ElencoCampi.Item(c).NomeCampo) = Val(Dettaglio.ElencoCampi.Item(c).ValoreCampo())
                                                                Else
                                                                    riga(Dettaglio.ElencoCampi.Item(c).NomeCampo) = Dettaglio.ElencoCampi.Item(c).ValoreCampo()
                                                                End If
                                                            End If
                                                        Else
                                                            riga(Dettaglio.ElencoCampi.Item(c).NomeCampo) = Dettaglio.ElencoCampi.Item(c).ValoreCampo()
                                                        End If
                                                    End If
                                                Else
                                                    ' A Nothing value, as opposed to DBNull, clears the
                                                    ' column whatever the field type, including file,
                                                    ' image and signature fields.
                                                    riga(Dettaglio.ElencoCampi.Item(c).NomeCampo) = DBNull.Value
                                                End If
                                            End If
                                        Next
                                    Next
                                    ' Closes the batch opened before the row loop, so the grid
                                    ' refreshes once after all matching rows are changed.
                                    Tabella.EndDataUpdate()
                                Else
                                    Tabella.BeginDataUpdate()
                                    For Each riga As DataRow In ListaRighe
                                        v.Tabella.TabellaDati.Rows.Remove(riga)
                                    Next
                                    Tabella.EndDataUpdate()
                                End If
                                ' A new row is added only when no row matched and the record's arc
                                ' and eli values equal this page's NumeroArchivio and Cestino, so
                                ' a record for another archive or bin state is not shown here.
                                ' Both keys must exist in ElencoCampi, otherwise the lookup throws
                                ' and the update ends with E107.
                                If ListaRighe.Count = 0 AndAlso (Dettaglio.ElencoCampi("arc").ValoreCampo() = v.NumeroArchivio And Dettaglio.ElencoCampi("eli").ValoreCampo() = v.Cestino) Then
                                    'Se ancora la riga non è stata trovata la aggiungo
                                    Tabella.BeginDataUpdate()
                                    ' The row is built apart from the table and only added once
                                    ' every column is filled, so the table and grid never see it
                                    ' half done.
                                    Dim r As DataRow = dt.NewRow()

                                    ' These columns get fixed starting values before the field
                                    ' loop and must exist in the DataTable, otherwise the
                                    ' assignment throws; a field with the same name may still
                                    ' change them below.
                                    r("NN") = False
                                    r("CC") = 0
                                    r("utc") = ""
                                    r("tidc") = 0
                                    r("tap") = ""
                                    r("dsp") = ""
                                    r("dsc") = ""
                                    r("dsq1") = 0
                                    r("dsq2") = 0

                                    'assegno i dati al datatable
                                    For Each c As String In elecampi
                                        'Se presente il campo (sempre)
                                        If Dettaglio.ElencoCampi.Item(c).TipoCampo = CDati.TipoCampo.File Then
                                            Dim f As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Dettaglio.ElencoCampi.Item(c).ValoreCampo())
                                            ' Unlike the update path, the raw JSON is written to
                                            ' the column named by the dictionary key c rather than
                                            ' by NomeCampo.
                                            r(c) = Dettaglio.ElencoCampi.Item(c).ValoreCampo()
                                            If Not IsNothing(f) Then
                                                r("file_" + Dettaglio.ElencoCampi.Item(c).NomeCampo) = NT.SmontaPercorso(CStr(f("nomefile"))).NomeFileCompleto
                                            Else
                                                r("file_" + Dettaglio.ElencoCampi.Item(c).NomeCampo) = ""
                                            End If
                                        ElseIf Dettaglio.ElencoCampi.Item(c).TipoCampo = CDati.TipoCampo.Immagine Then
                                            Dim f As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Dettaglio.ElencoCampi.Item(c).ValoreCampo())
                                            If Not IsNothing(f) Then
                                                If Not IsNothing(Dettaglio.ElencoCampi.Item(c).Controllo) Then
                                                    ' Any control other than CRigaVerticale is cast to
                                                    ' CImmagine, so another control type throws
                                                    ' InvalidCastException, the row is not added and the
                                                    ' update ends with E107.
                                                    Dim immagineControllo As System.Drawing.Image = If(TypeOf Dettaglio.ElencoCampi.Item(c).Controllo Is CRigaVerticale, DirectCast(Dettaglio.ElencoCampi.Item(c).Controllo, CRigaVerticale).Immagine, DirectCast(Dettaglio.ElencoCampi.Item(c).Controllo, CImmagine).TextEdit1.Image)
                                                    If Not IsNothing(immagineControllo) Then
                                                        Using stream As New MemoryStream()
                                                            Dim img As System.Drawing.Image = immagineControllo
                                                            img = NT.ScalaImmagine(img, NT.Sistema.DimensioneThumb, NT.Sistema.DimensioneThumb, False)
                                                            img.Save(stream, NT.TipoImmagine(img))
                                                            r("thumb_" + Dettaglio.ElencoCampi.Item(c).NomeCampo) = stream.ToArray()
                                                        End Using
                                                    Else
                                                        r("thumb_" + Dettaglio.ElencoCampi.Item(c).NomeCampo) = DBNull.Value
                                                    End If
                                                Else
                                                    ' Without a control the thumbnail is fetched through
                                                    ' the gguidfile entry; a null result leaves the
                                                    ' column as it is.
                                                    Dim buff As Byte() = DB.RecuperaFile(NT.Sistema, "", CStr(f("gguidfile")))
                                                    If Not IsNothing(buff) Then r("thumb_" + Dettaglio.ElencoCampi.Item(c).NomeCampo) = buff
                                                End If
                                            Else
                                                r("thumb_" + Dettaglio.ElencoCampi.Item(c).NomeCampo) = Nothing
                                            End If
                                        ElseIf Dettaglio.ElencoCampi.Item(c).TipoCampo = CDati.TipoCampo.Firma Then
                                            Dim f As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Dettaglio.ElencoCampi.Item(c).ValoreCampo())
                                            If Not IsNothing(f) Then
                                                If Not IsNothing(Dettaglio.ElencoCampi.Item(c).Controllo) Then
                                                    ' Same choice as for images, with CFirma as the
                                                    ' fallback cast; a JSON null leaves the thumb_
                                                    ' column untouched here, unlike the image branch.
                                                    Dim immagineControllo As System.Drawing.Image = If(TypeOf Dettaglio.ElencoCampi.Item(c).Controllo Is CRigaVerticale, DirectCast(Dettaglio.ElencoCampi.Item(c).Controllo, CRigaVerticale).Immagine, DirectCast(Dettaglio.ElencoCampi.Item(c).Controllo, CFirma).TextEdit1.Image)
                                                    If Not IsNothing(immagineControllo) Then
                                                        Using stream As New MemoryStream()
                                                            Dim img As System.Drawing.Image = immagineControllo
                                                            img = NT.ScalaImmagine(img, NT.Sistema.DimensioneThumb, NT.Sistema.DimensioneThumb, False)
                                                            img.Save(stream, NT.TipoImmagine(img))
                                                            r("thumb_" + Dettaglio.ElencoCampi.Item(c).NomeCampo) = stream.ToArray()
                                                        End Using
                                                    Else
                                                        r("thumb_" + Dettaglio.ElencoCampi.Item(c).NomeCampo) = DBNull.Value
                                                    End If
                                                Else
                                                    Dim buff As Byte() = DB.RecuperaFile(NT.Sistema, "", CStr(f("gguidfile")))
                                                    If Not IsNothing(buff) Then r("thumb_" + Dettaglio.ElencoCampi.Item(c).NomeCampo) = buff
                                                End If
                                            End If
                                        ElseIf Not (Dettaglio.ElencoCampi.Item(c).TipoCampo = CDati.TipoCampo.Separatore Or Dettaglio.ElencoCampi.Item(c).TipoCampo = CDati.TipoCampo.Pulsante Or Dettaglio.ElencoCampi.Item(c).TipoCampo = CDati.TipoCampo.Html) Then
                                            ' Decimal, currency and percentage values given as
                                            ' text have their dots turned into commas before the
                                            ' assignment, so 12.50 is offered as 12,50; if that
                                            ' assignment throws, the original text is tried
                                            ' instead. A DBNull value leaves the column for the
                                            ' fill loop below.
                                            If Dettaglio.ElencoCampi.Item(c).TipoCampo = CDati.TipoCampo.NumeroVirgola Or Dettaglio.ElencoCampi.Item(c).TipoCampo = CDati.TipoCampo.Valuta Or Dettaglio.ElencoCampi.Item(c).TipoCampo = CDati.TipoCampo.Percentuale Then
                                                If Not IsDBNull(Dettaglio.ElencoCampi.Item(c).ValoreCampo()) Then
                                                    If TypeOf Dettaglio.ElencoCampi.Item(c).ValoreCampo() Is String Then
                                                        Try
                                                            r(Dettaglio.ElencoCampi.Item(c).NomeCampo) = Replace(CStr(Dettaglio.ElencoCampi.Item(c).ValoreCampo()), ".", ",")
                                                        Catch ex As Exception
                                                            r(Dettaglio.ElencoCampi.Item(c).NomeCampo) = Dettaglio.ElencoCampi.Item(c).ValoreCampo()
                                                        End Try
                                                    Else
                                                        r(Dettaglio.ElencoCampi.Item(c).NomeCampo) = Dettaglio.ElencoCampi.Item(c).ValoreCampo()
                                                    End If
                                                End If
                                            Else
                                                'L'aggiornamento non deve comportare una sovrascrittura di valori vuoti inviati dal webserver
                                                'Es, l'invio solo della data di modifica (per aggiornare le versioni) non deve comportare un azzeramnento di altri valori
                                                If Not IsDBNull(Dettaglio.ElencoCampi.Item(c).ValoreCampo()) Then
                                                    ' On the new row a value is written only if the
                                                    ' cell, read through NT.CheckStringDBNull, is empty,
                                                    ' so a starting value set above is kept when it
                                                    ' reads as non-empty.
                                                    If NT.CheckStringDBNull(r(Dettaglio.ElencoCampi.Item(c).NomeCampo)) = "" Then r(Dettaglio.ElencoCampi.Item(c).NomeCampo) = Dettaglio.ElencoCampi.Item(c).ValoreCampo
                                                Else
                                                    ' A DBNull value becomes DBNull for a date field and
                                                    ' an empty string for every other type.
                                                    If Dettaglio.ElencoCampi.Item(c).TipoCampo = CDati.TipoCampo.Data Then
                                                        r(Dettaglio.ElencoCampi.Item(c).NomeCampo) = DBNull.Value
                                                    Else
                                                        r(Dettaglio.ElencoCampi.Item(c).NomeCampo) = ""
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next

                                    'Aggiorno eventuali campi vuoti per evitare errori sulla consistanza
                                    For Each col As DataColumn In dt.Columns
                                        ' Any column still DBNull after the field loop gets an
                                        ' empty string if it is a String column and 0 if it is
                                        ' Double, Int32 or Single; columns of other types, such as
                                        ' dates, booleans or byte arrays, stay DBNull.
                                        If IsDBNull(r(col.ColumnName)) Then
                                            Select Case col.DataType.ToString()
                                                Case "System.String"
                                                    r(col.ColumnName) = ""
                                                Case "System.Double", "System.Int32", "System.Single"
                                                    r(col.ColumnName) = 0
                                            End Select
                                        End If
                                    Next
                                    ' The row is added inside the data update, so it appears in
                                    ' the grid when EndDataUpdate runs.
                                    dt.Rows.Add(r)
                                    Tabella.EndDataUpdate()
                                End If
                                'la post internale viene lanciata solo sull'aggiornamento standard
                                PostAggiornamentoAnagrafica(v)
                            End If
                        End If
                    End If
                Next
            End If
            ' Runs after the page loop and also when Dettaglio has no TabellaDB, in which case it
            ' is the only work done; it receives the same errore object.
            AggiornaSezioniSpecifiche(Dettaglio, errore)
        Catch ex As Exception
            errore.CodiceErrore = "E107"
            errore.MessaggioErrore = " (" & NomeTabella & ") " & ex.Message
            ' Closes a data update that the exception may have left open, so the grid does not
            ' stay suspended.
            If Not IsNothing(Tabella) Then Tabella.EndDataUpdate()
            Return True
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Removes from BM each item recorded in BottoniMenuPop and then empties the list; items built
    ''' with AggiungiAMenu set to False are not recorded and so are not removed here.
    ''' </summary>
    Public Sub ResettaPopMenu()
        For Each b In BottoniMenuPop
            BM.Items.Remove(b)
        Next
        BottoniMenuPop.Clear()
    End Sub

    ''' <summary>
    ''' Builds a bold, word-wrapped text item with a light grey-blue menu background; with
    ''' AggiungiAMenu left True it is recorded in BottoniMenuPop so the next ResettaPopMenu removes
    ''' it.
    ''' </summary>
    Public Function AggiungiTestoPopMenu(Descrizione As String, Immagine As Image, Optional AggiungiAMenu As Boolean = True) As DevExpress.XtraBars.BarStaticItem
        Dim b As New DevExpress.XtraBars.BarStaticItem
        b.Caption = Descrizione
        b.Glyph = Immagine
        b.ItemInMenuAppearance.Normal.Options.UseBackColor = True
        b.ItemInMenuAppearance.Normal.BackColor = Color.FromArgb(255, 226, 229, 234)
        b.ItemInMenuAppearance.Normal.Options.UseBackColor = True
        b.ItemAppearance.Normal.Options.UseFont = True
        b.ItemAppearance.Normal.Font = New Font("Arial", 10, FontStyle.Bold)

        ' Wrapping lets a long description break over several lines instead of widening the menu.
        b.ItemAppearance.Normal.TextOptions.WordWrap = WordWrap.Wrap


        If AggiungiAMenu Then BottoniMenuPop.Add(b)
        Return b
    End Function

    Public Function AggiungiMenuPopMenu(Descrizione As String, Immagine As Image, Bottoni As List(Of DevExpress.XtraBars.BarItem), Optional AggiungiAMenu As Boolean = True) As DevExpress.XtraBars.BarItem
        ' CreateMenu builds a sub-menu item in BM holding the given items in list order; the
        ' caption is set again and the glyph added afterwards. With AggiungiAMenu left True the
        ' sub-menu is recorded for ResettaPopMenu.
        Dim b As DevExpress.XtraBars.BarItem = BM.Items.CreateMenu(Descrizione, Bottoni.ToArray)
        b.Caption = Descrizione
        b.Glyph = Immagine

        ' Uses the shared label font from MMain rather than the fixed Arial font of the text
        ' items.
        b.ItemAppearance.SetFont(MMain.FontEtichetta)

        If AggiungiAMenu Then BottoniMenuPop.Add(b)
        Return b
    End Function
End Class
