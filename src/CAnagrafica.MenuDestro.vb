Imports System.Data
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System.Net.Sockets
Imports DevExpress.Utils
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraGrid.Views.Layout
Imports DevExpress.XtraGrid.Views.Layout.ViewInfo
Imports DevExpress.XtraMap
Imports Newtonsoft.Json.Linq
Imports TXTextControl

Partial Class CAnagrafica
    Inherits System.Windows.Forms.UserControl
    Implements IPagina

#Region "Variabili"

    Private WithEvents VistaGalleria As DevExpress.XtraGrid.Views.Layout.LayoutView

    Private WithEvents zoomTrackBarControl1 As DevExpress.XtraEditors.ZoomTrackBarControl

    'Modulo galleria

#End Region

    ''' <summary>
    ''' Builds the right-click menu for one row, shows it at the mouse position if it has any items,
    ''' and reports any exception as error E899B. Each item gets PremoBottonePOP as its click
    ''' handler and carries an object array whose first string names the action, such as
    ''' METTIINCESTINO or STAMPA. Later elements hold that action's data. Items passed False are
    ''' gathered into a list that becomes a submenu; items and menus passed True are the ones placed
    ''' at the top level.
    ''' </summary>
    Public Sub CreaMenuDestro(Riga As System.Data.DataRow, Editabile As Boolean)

        Try

            Cursor = Cursors.WaitCursor

            ' The shared pop menu is reset first so items from an earlier right-click are not
            ' shown again next to the new ones.
            FM.ResettaPopMenu()

            ' Outside the basket, a non-editable row gets a Delete menu. An editable one gets only
            ' a single delete-detail-rows item.
            If _Cestino = 0 Then

                If Not Editabile Then

                    'Pulsanti cancellazioni archivio

                    Dim Bottoni As New List(Of BarItem)
                    Dim Bottoni1 As New List(Of BarItem)
                    Dim Bottoni2 As New List(Of BarItem)

                    ' Moving to the basket is offered only when one of these three flags is set
                    ' and the table is editable. Permanent deletion below depends only on the
                    ' table's deletable setting.
                    If NT.Sistema.VersioneStandard Or NT.SuperU Or NT.Sistema.Cloud Then

                        If NT.NPER(_VoceMenu.Modulo.TabellaDB.Editabile) Then

                            Dim b As BarItem

                            ' Each destructive action sits in a submenu whose only entry is a
                            ' confirm item, so it takes a second, deliberate click to run.
                            b = FM.AggiungiVocePopMenu(NT.TR("ICONFIRM"), New Object() {"METTIINCESTINO"}, My.Resources.Resources.checkmark32, False)
                            AddHandler b.ItemClick, AddressOf PremoBottonePOP
                            Bottoni1.Add(b)

                            Dim bm = FM.AggiungiMenuPopMenu(NT.TR("PUTINBASKET"), My.Resources.Resources.trash_can32, Bottoni1, False)
                            Bottoni.Add(bm)

                        End If

                    End If

                    If NT.NPER(_VoceMenu.Modulo.TabellaDB.Eliminabile) Then

                        Dim b As BarItem

                        b = FM.AggiungiVocePopMenu(NT.TR("ICONFIRM"), New Object() {"ELIMINADEFINITIVAMENTE"}, My.Resources.Resources.checkmark32, False)
                        AddHandler b.ItemClick, AddressOf PremoBottonePOP
                        Bottoni2.Add(b)

                        Dim bm = FM.AggiungiMenuPopMenu(NT.TR("DELETEDEF"), My.Resources.Resources.cancel32, Bottoni2, False)
                        Bottoni.Add(bm)


                    End If

                    ' The Delete parent menu is added only when at least one of its two actions
                    ' passed its permission check, so no empty menu appears.
                    If Bottoni.Count > 0 Then

                        FM.AggiungiMenuPopMenu(NT.TR("DELETE"), My.Resources.Resources.trash_can32, Bottoni, True)

                    End If

                Else

                    Dim b As BarItem

                    b = FM.AggiungiVocePopMenu(NT.TR("DELETEROW"), New Object() {"ELIMINARIGHEDETTAGLIO"}, My.Resources.Resources.trash_can32, True)
                    AddHandler b.ItemClick, AddressOf PremoBottonePOP

                End If

            Else

                ' Inside the basket only two actions exist: permanent delete, needing the
                ' deletable setting, and restore, needing the editable setting. Each again sits
                ' behind a confirm item.
                If NT.NPER(_VoceMenu.Modulo.TabellaDB.Eliminabile) Then

                    Dim Bottoni2 As New List(Of BarItem)

                    Dim b As BarItem

                    b = FM.AggiungiVocePopMenu(NT.TR("ICONFIRM"), New Object() {"ELIMINADEFINITIVAMENTE"}, My.Resources.Resources.checkmark32, False)
                    AddHandler b.ItemClick, AddressOf PremoBottonePOP
                    Bottoni2.Add(b)

                    FM.AggiungiMenuPopMenu(NT.TR("DELETEDEF"), My.Resources.Resources.cancel32, Bottoni2, True)

                End If

                If NT.NPER(_VoceMenu.Modulo.TabellaDB.Editabile) Then

                    Dim Bottoni2 As New List(Of BarItem)

                    Dim b As BarItem

                    b = FM.AggiungiVocePopMenu(NT.TR("ICONFIRM"), New Object() {"RIPRISTINA"}, My.Resources.Resources.checkmark32, False)
                    AddHandler b.ItemClick, AddressOf PremoBottonePOP
                    Bottoni2.Add(b)

                    FM.AggiungiMenuPopMenu(NT.TR("RESET"), My.Resources.Resources.reply32, Bottoni2, True)

                End If

            End If

            ' The archive menu appears only for editable tables outside the basket. Without the
            ' version or user flags it offers a single upgrade item instead of the archives.
            If NT.NPER(_VoceMenu.Modulo.TabellaDB.Editabile) Then

                'Add Menu Standard
                If _Cestino = 0 Then

                    If NT.Sistema.VersioneStandard Or NT.SuperU Or NT.Sistema.Cloud Then

                        Dim elenco = DB.ElencoArchivi(NT.Sistema, _VoceMenu.Modulo.NomeTabella)

                        Dim Bottoni2 As New List(Of BarItem)

                        Dim b As BarItem
                        b = FM.AggiungiVocePopMenu(NT.TR("NEWARC"), New Object() {"NUOVOARCHIVIO"}, My.Resources.Resources.folder2_add32, False)
                        AddHandler b.ItemClick, AddressOf PremoBottonePOP
                        Bottoni2.Add(b)

                        ' Keys are copied into a new list before looping. Each key is split on "|"
                        ' and its first part becomes the label, while the dictionary value, as
                        ' text, is the archive number sent with the ARCHIVIO action.
                        For Each al In New List(Of String)(elenco.Keys)

                            Dim arc = Split(al, "|")

                            b = FM.AggiungiVocePopMenu(arc(0), New Object() {"ARCHIVIO", elenco(al).ToString}, My.Resources.Resources.folder232, False)
                            AddHandler b.ItemClick, AddressOf PremoBottonePOP
                            Bottoni2.Add(b)

                        Next

                        ' A "remove from archive" item, sending archive "0", is added only when
                        ' the current menu entry already shows a non-zero archive.
                        If _VoceMenu.NumeroArchivio <> 0 Then
                            b = FM.AggiungiVocePopMenu(NT.TR("REMOVETOARC"), New Object() {"ARCHIVIO", "0"}, My.Resources.Resources.outbox32, False)
                            AddHandler b.ItemClick, AddressOf PremoBottonePOP
                            Bottoni2.Add(b)
                        End If

                        FM.AggiungiMenuPopMenu(NT.TR("STORES"), My.Resources.Resources.folder24, Bottoni2, True)

                    Else

                        Dim Bottoni2 As New List(Of BarItem)

                        Dim b As BarItem
                        b = FM.AggiungiVocePopMenu(NT.TR("UPGRADETOSTANDARD"), New Object() {"PASSSAABASIC"}, My.Resources.Resources.populate_database32, False)
                        b.ItemAppearance.Normal.Font = New Font("Calibri", 10, FontStyle.Bold)
                        AddHandler b.ItemClick, AddressOf PremoBottonePOP
                        Bottoni2.Add(b)

                        FM.AggiungiMenuPopMenu(NT.TR("STORES"), My.Resources.Resources.folder24, Bottoni2, True)

                    End If

                End If

            End If

            'Add Menu Stampa
            If Not Editabile Then
                ' Print layouts for this table. Each value holds a label at index 0 and a flag at
                ' index 1 that only picks the icon: 0 gets the text icon, anything else gets the
                ' labels icon. The dictionary key is sent as the print id.
                Dim elenco = DB.ElencoStampe(NT.Sistema, _VoceMenu.Modulo.NomeTabella)

                Dim Bottoni1 As New List(Of BarItem)
                Dim bs As BarItem

                If elenco.Count > 0 Then

                    Dim chiavi As New List(Of String)(elenco.Keys)

                    For Each k In chiavi

                        If elenco(k)(1) = 0 Then
                            bs = FM.AggiungiVocePopMenu(elenco(k)(0), New Object() {"STAMPA", k}, My.Resources.Resources.word_wrap232, False)
                        Else
                            bs = FM.AggiungiVocePopMenu(elenco(k)(0), New Object() {"STAMPA", k}, My.Resources.Resources.labels32, False)
                        End If

                        AddHandler bs.ItemClick, AddressOf PremoBottonePOP
                        Bottoni1.Add(bs)

                    Next

                    FM.AggiungiMenuPopMenu(NT.TR("PRINTER"), My.Resources.Resources.printer32, Bottoni1, True)

                End If

            End If

            'Add Menu invia mail
            If Not Editabile Then

                'recupero i campi email dell'anagrafica 
                Dim listacampiemail As New List(Of String)
                ' Collects the names of every field whose type is Email. Only these fields are
                ' offered as recipients below.
                For Each campo In CTabella1.TabellaDB.ListaCampi
                    If CTabella1.TabellaDB.Campi(campo).TipoCampo = CDati.TipoCampo.Email Then
                        listacampiemail.Add(campo)
                    End If
                Next

                'recupero l'elenco dei template email
                Dim tparray As New List(Of Object())

                ' Mail templates for this table that are not deleted, sorted by name. The table
                ' name is embedded with single quotes doubled so a quote in it cannot break the
                ' SQL literal.
                Dim tp = NT.Sistema.Tabella("SELECT * FROM so_mails WHERE tablename='" & Replace(CTabella1.NomeTabella, "'", "''") & "' AND eli=0 ORDER by mailname")
                For Each ritp As DataRow In tp.Rows
                    ' Only templates whose displayable flag passes NT.NPER are kept, each as
                    ' {name, gguid, mailwindows}.
                    If NT.NPER(ritp("displayable")) = True Then
                        tparray.Add(New Object() {ritp("mailname"), ritp("gguid"), ritp("mailwindows")})
                    End If
                Next

                ' With no templates, each non-empty address becomes one direct send item. With
                ' templates, each address gets its own submenu instead.
                If tparray.Count = 0 Then

                    If listacampiemail.Count > 0 Then

                        Dim bmSendMail As New List(Of BarItem)
                        For Each addressname In listacampiemail

                            ' Address fields that are empty on this row are skipped, so a record
                            ' with no addresses gets no mail menu.
                            If Riga(addressname) <> "" Then

                                Dim bs As BarItem
                                bs = FM.AggiungiVocePopMenu(NT.TR("SENDTO") & " " & Riga(addressname), New Object() {"INVIAMAIL", Riga(addressname), Riga}, My.Resources.Resources.address32, False)
                                AddHandler bs.ItemClick, AddressOf PremoBottonePOP
                                bmSendMail.Add(bs)

                            End If

                        Next

                        If bmSendMail.Count > 0 Then
                            FM.AggiungiMenuPopMenu(NT.TR("SENDMAIL"), My.Resources.Resources.address_book32, bmSendMail, True)
                        End If

                    End If

                Else

                    If listacampiemail.Count > 0 Then

                        Dim bmSendMail As New List(Of BarItem)

                        For Each addressname In listacampiemail

                            If Riga(addressname) <> "" Then

                                Dim bmTemplate As New List(Of BarItem)
                                Dim bs As BarItem

                                ' The first entry of each address submenu passes Nothing as the
                                ' template; the entries after it pass one template array each.
                                bs = FM.AggiungiVocePopMenu(NT.TR("EMPTY2"), New Object() {"INVIAMAILTEMPLATE", Riga(addressname), Nothing, Riga}, My.Resources.Resources.inbox32b, False)
                                AddHandler bs.ItemClick, AddressOf PremoBottonePOP
                                bmTemplate.Add(bs)

                                For Each tpname In tparray

                                    bs = FM.AggiungiVocePopMenu(tpname(0), New Object() {"INVIAMAILTEMPLATE", Riga(addressname), tpname, Riga}, My.Resources.Resources.inbox32b, False)
                                    AddHandler bs.ItemClick, AddressOf PremoBottonePOP
                                    bmTemplate.Add(bs)

                                Next

                                Dim bm = FM.AggiungiMenuPopMenu(NT.TR("SENDTO") & " " & Riga(addressname), My.Resources.Resources.address32, bmTemplate, False)
                                bmSendMail.Add(bm)

                            End If

                        Next

                        If bmSendMail.Count > 0 Then
                            FM.AggiungiMenuPopMenu(NT.TR("SENDMAIL"), My.Resources.Resources.address_book32, bmSendMail, True)
                        End If

                    End If

                End If

            End If

            'Add Menu Duplicazione Schemi
            If Not Editabile Then

                Dim bmDuplicate As New List(Of BarItem)
                Dim b As BarItem

                '************************** duplicazione nella stessa tabella
                If NT.Sistema.ListaTabelle.Contains(CTabella1.NomeTabella) Then

                    Dim elencoschemi = NT.Sistema.ElencoSchemi(CTabella1.NomeTabella)

                    Dim elencoschemipuliti As New List(Of Object())
                    ' Only schemes whose third element passes NT.NPER are kept. Elements 0 and 1
                    ' are used as the scheme id and the menu label.
                    For Each listaschema In elencoschemi
                        If NT.NPER(listaschema(2)) Then
                            elencoschemipuliti.Add(listaschema)
                        End If
                    Next

                    ' With no usable scheme, a single item duplicates with an empty scheme id, and
                    ' only if the table is editable. Otherwise every scheme gets an item under a
                    ' submenu titled with the table's new-record label.
                    If elencoschemipuliti.Count = 0 Then

                        If NT.NPER(CTabella1.TabellaDB.Editabile) Then
                            b = FM.AggiungiVocePopMenu(CTabella1.TabellaDB.EtichettaNuovo, New Object() {"DUPLICARIGA", "", New Object() {"", CTabella1.NomeTabella}, Riga}, My.Resources.Resources.cms32, False)
                            AddHandler b.ItemClick, AddressOf PremoBottonePOP
                            bmDuplicate.Add(b)
                        End If

                    Else

                        Dim bmDupPuliti As New List(Of BarItem)
                        For Each schema In elencoschemipuliti
                            b = FM.AggiungiVocePopMenu(schema(1), New Object() {"DUPLICARIGA", schema(0), schema, Riga}, My.Resources.Resources.cms32, False)
                            AddHandler b.ItemClick, AddressOf PremoBottonePOP
                            bmDupPuliti.Add(b)
                        Next

                        Dim bm = FM.AggiungiMenuPopMenu(CTabella1.TabellaDB.EtichettaNuovo, My.Resources.Resources.table32, bmDupPuliti, False)
                        bmDuplicate.Add(bm)

                    End If

                End If

                'Add duplicazione nei dettagli
                If NT.Sistema.VersionePRO Or NT.SuperU Or NT.Sistema.Cloud Then

                    If CTabella1.TabellaDB.Parametri.ContainsKey("duplications_tables") Then

                        Dim arrayDettagli As New List(Of Object())

                        Dim listadetails As JArray
                        listadetails = CTabella1.TabellaDB.Parametri("duplications_tables")
                        For Each details As JValue In listadetails

                            ' Looks the table up in the tables list, with quotes doubled inside
                            ' the filter literal. A name with no match, not displayable, or
                            ' missing from the system's table list is dropped.
                            Dim r = DB.TabellaTabelle.Select("tablename='" & Replace(details.ToString, "'", "''") & "'")

                            If r.Count > 0 Then

                                If NT.NPER(r(0)("displayable")) And NT.Sistema.ListaTabelle.Contains(details.ToString) Then

                                    ' Each kept detail table is stored as {new-record label, table
                                    ' name}. That pair is sent as the third element of its
                                    ' duplicate actions.
                                    arrayDettagli.Add(New Object() {r(0)("newlabel"), details.ToString})

                                End If

                            End If

                        Next

                        If arrayDettagli.Count > 0 Then

                            For Each tb In arrayDettagli

                                Dim elencoschemi = NT.Sistema.ElencoSchemi(tb(1))

                                Dim elencoschemipuliti As New List(Of Object())

                                For Each listaschema In elencoschemi
                                    If NT.NPER(listaschema(2)) Then
                                        elencoschemipuliti.Add(listaschema)
                                    End If
                                Next

                                ' Same rule as for the main table: no usable scheme gives one item
                                ' with an empty scheme id, and several schemes give a submenu. No
                                ' editable check is made here.
                                If elencoschemipuliti.Count = 0 Then

                                    b = FM.AggiungiVocePopMenu(tb(0), New Object() {"DUPLICARIGA", "", tb, Riga}, My.Resources.Resources.cms32, False)
                                    AddHandler b.ItemClick, AddressOf PremoBottonePOP
                                    bmDuplicate.Add(b)



                                Else

                                    Dim bmDupPuliti As New List(Of BarItem)
                                    For Each schema In elencoschemipuliti
                                        b = FM.AggiungiVocePopMenu(schema(1), New Object() {"DUPLICARIGA", schema(0), tb, Riga}, My.Resources.Resources.cms32, False)
                                        AddHandler b.ItemClick, AddressOf PremoBottonePOP
                                        bmDupPuliti.Add(b)
                                    Next

                                    Dim bm = FM.AggiungiMenuPopMenu(tb(0), My.Resources.Resources.table32, bmDupPuliti, False)
                                    bmDuplicate.Add(bm)

                                End If

                            Next

                        End If


                    End If

                End If

                If bmDuplicate.Count > 0 Then

                    FM.AggiungiMenuPopMenu(NT.TR("DUPLICATEIN"), My.Resources.Resources.pathfinder_substract32, bmDuplicate, True)

                End If

            End If


            ' The cursor is restored before the popup opens, so the menu is not shown under a wait
            ' cursor.
            Cursor = Cursors.Default

            ' Nothing is shown when every section was filtered out by permissions or empty data.
            If FM.BottoniMenuPop.Count > 0 Then
                FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
                FM.PM.ShowPopup(Control.MousePosition)
            End If

        Catch ex As Exception
            ' Reset here as well, because an exception skips the normal reset above.
            Cursor = Cursors.Default
            Errore.CodiceErrore = "E899B"
            Errore.MessaggioErrore = ex.Message
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End Try

    End Sub

    Private Sub CTabella1_ClickDestroRiga(Tabella As CTabella, Riga As System.Data.DataRow, e As System.Windows.Forms.MouseEventArgs) Handles CTabella1.ClickDestroRiga

        ' Clicks that hit no row produce no menu. The row becomes editable or not from the
        ' control's Editabile setting.
        If Not IsNothing(Riga) Then
            If Not Editabile Then
                CreaMenuDestro(Riga, False)
            Else
                CreaMenuDestro(Riga, True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rescales gallery cards from the zoom bar. The factor is zoom/100 − 0.2, so a value of 20
    ''' keeps the original size. With a 200×150 base, zoom 50 gives 0.3 and cards of 260×195 (photo
    ''' width 250); zoom 0 gives −0.2 and cards of 160×120.
    ''' </summary>
    Private Sub ZoomTrackBarControl1_EditValueChanged(sender As Object, e As EventArgs)

        If originalCardMinSize = Size.Empty Then
            originalCardMinSize = VistaGalleria.CardMinSize
        End If

        Dim scaleFactor As Double = CInt(Fix(zoomTrackBarControl1.EditValue)) / 100 - 0.2

        Dim newSize As Size = New Size(originalCardMinSize.Width + CInt(Fix(originalCardMinSize.Width * scaleFactor)), originalCardMinSize.Height + CInt(Fix(originalCardMinSize.Height * scaleFactor)))
        ' The photo editor is kept 10 pixels narrower than the card so it fits inside the card's
        ' width.
        layoutViewField_colPhoto.EditorPreferredWidth = newSize.Width - 10
        VistaGalleria.CardMinSize = newSize

    End Sub

    ''' <summary>
    ''' The event arguments carry no location, so the current mouse position is converted to grid
    ''' coordinates and hit-tested. Only a double-click on a card opens that record by its gguid.
    ''' </summary>
    Private Sub VistaGalleria_DoubleClick(sender As Object, e As EventArgs)

        Dim View As LayoutView = CType(sender, LayoutView)
        Dim pt As Point = View.GridControl.PointToClient(Control.MousePosition)
        Dim info As LayoutViewHitInfo = View.CalcHitInfo(pt)

        If info.InCard Then
            Dim row As DataRow = View.GetDataRow(info.RowHandle)
            FM.AggiungiDettaglio(Me, row("gguid"), VoceMenu.Modulo, PaginaTAB, Nothing, Errore)
        End If

    End Sub

    Private Sub VistaGalleria_MouseDown(sender As Object, e As MouseEventArgs)

        ' Only the right button opens the menu, and only over a card with a data row. Gallery
        ' cards always get the non-editable menu.
        If e.Button = MouseButtons.Right Then

            Dim View As LayoutView = CType(sender, LayoutView)
            Dim pt As Point = View.GridControl.PointToClient(Control.MousePosition)
            Dim info As LayoutViewHitInfo = View.CalcHitInfo(pt)

            If info.InCard Then
                Dim row As DataRow = View.GetDataRow(info.RowHandle)
                If Not IsNothing(row) Then
                    CreaMenuDestro(row, False)
                End If
            End If

        End If

    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs)

        ' Opens a detail page with an empty gguid in place of a record id, using the button as the
        ' source. Any code other than "E000" is shown as an error.
        FM.AggiungiDettaglio(SimpleButton2, "", _VoceMenu.Modulo, _PaginaTAB, Nothing, Errore)

        If Errore.CodiceErrore <> "E000" Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End If

    End Sub

    ''' <summary>
    ''' Runs after the grid's column filters change. It recomputes totals and, for map modules,
    ''' rebuilds the map points from the rows still visible.
    ''' </summary>
    Private Sub CTabella1_ColonneFiltrate() Handles CTabella1.ColonneFiltrate
        CalcolaTotali()

        If _VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Mappa Then

            ' The layer named "punti" is expected to be a vector layer fed by a list data adapter,
            ' whose Latitude and Longitude mappings name the columns to read.
            Dim ds = CType(CType(mapControl1.Layers("punti"), VectorItemsLayer).Data, ListSourceDataAdapter)

            If Not IsNothing(ds) Then

                ' Clone copies only the columns of the grid's table, so the point table starts
                ' empty and gets just the filtered rows.
                Dim tabellaPunti = CType(CTabella1.VistaGriglia.DataSource, DataView).Table.Clone

                ' Walks the grid's visible row handles. Handles with no data row are skipped by
                ' the IsNothing check.
                For i = 0 To CTabella1.VistaGriglia.RowCount Step 1
                    Dim rigam = CTabella1.VistaGriglia.GetDataRow(i)
                    If Not IsNothing(rigam) Then
                        ' Rows whose latitude or longitude is exactly 0 are treated as having no
                        ' coordinates and get no point on the map.
                        If rigam(ds.Mappings.Latitude) <> 0 And rigam(ds.Mappings.Longitude) <> 0 Then
                            Dim ro = tabellaPunti.NewRow
                            ro.ItemArray = rigam.ItemArray
                            tabellaPunti.Rows.Add(ro)
                        End If
                    End If
                Next

                ' Replacing the adapter's source swaps the whole point set, so points hidden by
                ' the filter vanish from the map.
                ds.DataSource = tabellaPunti

            End If

        End If

    End Sub

    ''' <summary>
    ''' Fits the view to all points. When there is exactly one point, it then sets zoom level 20.
    ''' </summary>
    Private Sub CentraMappa()

        Dim puntlayer = CType(mapControl1.Layers("punti"), VectorItemsLayer)
        If puntlayer.Data.Count > 0 Then
            mapControl1.ZoomToFitLayerItems()
            If puntlayer.Data.Items.Count = 1 Then
                mapControl1.ZoomLevel = 20
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each map point carries its record's gguid as an attribute, and a double-click opens that
    ''' record's detail page.
    ''' </summary>
    Private Sub mapControl1_MapItemDoubleClick(sender As Object, e As MapItemClickEventArgs)

        Dim gguid As String = CStr(e.Item.Attributes("gguid").Value)
        FM.AggiungiDettaglio(SimpleButton2, gguid, _VoceMenu.Modulo, _PaginaTAB, Nothing, Errore)

    End Sub

End Class
