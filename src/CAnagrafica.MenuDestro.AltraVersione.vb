' Builds the right-click popup menu for a record and handles the gallery, zoom and map views of
' the same list. CreaMenuDestro starts by calling FM.ResettaPopMenu. It then adds delete, archive,
' print, mail and duplicate entries, which are gated by _Cestino, Editabile and the NT.NPER
' checks. Only after all of that does it pass FM.BottoniMenuPop to FM.PM and show the menu at the
' mouse. Every entry goes to PremoBottonePOP, and its tag array starts with an action keyword such
' as "STAMPA" or "DUPLICARIGA", followed by that action's data. The grid, gallery and map handlers
' all end in CreaMenuDestro or FM.AggiungiDettaglio.
Imports System.Data.SqlClient
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Views.Card
Imports DevExpress.XtraEditors.Filtering.Templates
Imports System.Drawing.Printing
Imports Newtonsoft.Json.Linq
Imports DevExpress.XtraGrid.Views.Layout
Imports DevExpress.XtraVerticalGrid.Rows
Imports DevExpress.XtraVerticalGrid.Events
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraCharts
Imports System.Security.Cryptography
Imports DevExpress.XtraEditors.ViewInfo
Imports DevExpress.Data
Imports DevExpress.XtraVerticalGrid.Internal
Imports DevExpress.Utils.Win
Imports DevExpress.XtraGrid.Views.Layout.ViewInfo
Imports DevExpress.Utils.Frames
Imports DevExpress.XtraEditors.Drawing
Imports DevExpress.XtraMap
Imports DevExpress.XtraMap.Drawing
Imports System.ComponentModel.Design
Imports DevExpress.XtraGauges
Imports DevExpress.XtraGauges.Win

Partial Class CAnagrafica
    Inherits System.Windows.Forms.UserControl
    Implements IPagina

    ''' <summary>
    ''' Builds the whole menu from scratch on each call, so the reset must come first. The final
    ''' boolean passed to the Aggiungi calls is False for entries collected into a submenu list and
    ''' True for top-level entries. When Editabile is True, the print, mail and duplicate sections
    ''' are skipped entirely.
    ''' </summary>
    Public Sub CreaMenuDestro(Riga As DataRow, ByVal Editabile As Boolean)
        Try
            Me.Cursor = Cursors.WaitCursor
            FM.ResettaPopMenu()
            ' With _Cestino at 0, the delete menu offers "move to basket" and "delete
            ' definitively". With any other value it offers "delete definitively" and "restore" as
            ' top-level submenus instead. Each destructive action sits behind a single ICONFIRM
            ' sub-item, so it always takes a second click.
            If _Cestino = 0 Then
                If Editabile = False Then
                    Dim BOpz As DevExpress.XtraBars.BarItem
                    Dim BMenu As DevExpress.XtraBars.BarItem
                    Dim BList As New List(Of DevExpress.XtraBars.BarItem)
                    Dim ListaBSotto As New List(Of DevExpress.XtraBars.BarItem)
                    Dim ListaBSotto2 As New List(Of DevExpress.XtraBars.BarItem)
                    ' The move-to-basket option appears only when one of the three flags is set
                    ' and the Editabile permission passes. Definitive delete depends only on the
                    ' Eliminabile permission.
                    If NT.Sistema.VersioneStandard Or NT.SuperU Or NT.Sistema.Cloud Then
                        If NT.NPER(_VoceMenu.Modulo.TabellaDB.Editabile) Then
                            BOpz = FM.AggiungiVocePopMenu(NT.TR("ICONFIRM"), {"METTIINCESTINO"}, My.Resources.Resources.checkmark32, False)
                            AddHandler BOpz.ItemClick, AddressOf PremoBottonePOP
                            ListaBSotto2.Add(BOpz)
                            BMenu = FM.AggiungiMenuPopMenu(NT.TR("PUTINBASKET"), My.Resources.Resources.trash_can32, ListaBSotto2, False)
                            BList.Add(BMenu)
                        End If
                    End If
                    If NT.NPER(_VoceMenu.Modulo.TabellaDB.Eliminabile) Then
                        BOpz = FM.AggiungiVocePopMenu(NT.TR("ICONFIRM"), {"ELIMINADEFINITIVAMENTE"}, My.Resources.Resources.checkmark32, False)
                        AddHandler BOpz.ItemClick, AddressOf PremoBottonePOP
                        ListaBSotto.Add(BOpz)
                        BMenu = FM.AggiungiMenuPopMenu(NT.TR("DELETEDEF"), My.Resources.Resources.cancel32, ListaBSotto, False)
                        BList.Add(BMenu)
                    End If
                    ' The DELETE parent is added only if at least one of the two submenus was
                    ' built, which avoids an empty branch.
                    If BList.Count > 0 Then
                        FM.AggiungiMenuPopMenu(NT.TR("DELETE"), My.Resources.Resources.trash_can32, BList, True)
                    End If
                Else
                    ' In editable mode a single top-level entry replaces the whole delete tree.
                    Dim BOpz As DevExpress.XtraBars.BarItem
                    BOpz = FM.AggiungiVocePopMenu(NT.TR("DELETEROW"), {"ELIMINARIGHEDETTAGLIO"}, My.Resources.Resources.trash_can32, True)
                    AddHandler BOpz.ItemClick, AddressOf PremoBottonePOP
                End If
            Else
                Dim BOpz As DevExpress.XtraBars.BarItem
                ' Restore (RIPRISTINA) is checked against the Editabile permission, not
                ' Eliminabile, so a user may be able to restore without being able to delete.
                If NT.NPER(_VoceMenu.Modulo.TabellaDB.Eliminabile) Then
                    Dim ListaBSotto As New List(Of DevExpress.XtraBars.BarItem)
                    BOpz = FM.AggiungiVocePopMenu(NT.TR("ICONFIRM"), {"ELIMINADEFINITIVAMENTE"}, My.Resources.Resources.checkmark32, False)
                    AddHandler BOpz.ItemClick, AddressOf PremoBottonePOP
                    ListaBSotto.Add(BOpz)
                    FM.AggiungiMenuPopMenu(NT.TR("DELETEDEF"), My.Resources.Resources.cancel32, ListaBSotto, True)
                End If
                If NT.NPER(_VoceMenu.Modulo.TabellaDB.Editabile) Then
                    Dim ListaBSotto2 As New List(Of DevExpress.XtraBars.BarItem)
                    BOpz = FM.AggiungiVocePopMenu(NT.TR("ICONFIRM"), {"RIPRISTINA"}, My.Resources.Resources.checkmark32, False)
                    AddHandler BOpz.ItemClick, AddressOf PremoBottonePOP
                    ListaBSotto2.Add(BOpz)
                    FM.AggiungiMenuPopMenu(NT.TR("RESET"), My.Resources.Resources.reply32, ListaBSotto2, True)
                End If
            End If
            ' The archive menu needs the Editabile permission and _Cestino at 0. Without the
            ' version or super-user flags, it shows an upgrade entry in its place.
            If NT.NPER(_VoceMenu.Modulo.TabellaDB.Editabile) Then
                If _Cestino = 0 Then
                    If (NT.Sistema.VersioneStandard Or NT.SuperU Or NT.Sistema.Cloud) Then
                        Dim BOpz As DevExpress.XtraBars.BarItem
                        Dim ElencoArv As Dictionary(Of String, Integer)
                        ElencoArv = DB.ElencoArchivi(NT.Sistema, _VoceMenu.Modulo.NomeTabella)
                        Dim ListaBS As New List(Of DevExpress.XtraBars.BarItem)
                        BOpz = FM.AggiungiVocePopMenu(NT.TR("NEWARC"), {"NUOVOARCHIVIO"}, My.Resources.Resources.folder2_add32, False)
                        AddHandler BOpz.ItemClick, AddressOf PremoBottonePOP
                        ListaBS.Add(BOpz)
                        ' Keys are copied into a list before the loop. Each key is split on "|"
                        ' and only its first part becomes the label, while the dictionary value is
                        ' passed as text in the "ARCHIVIO" tag. For example, a key "Old|x" with
                        ' value 3 gives label "Old" and tag {"ARCHIVIO","3"}.
                        Dim ListaID As New List(Of String)(ElencoArv.Keys)
                        For Each IDA In ListaID
                            Dim Valori As String() = Split(IDA, "|")
                            BOpz = FM.AggiungiVocePopMenu(Valori(0), {"ARCHIVIO", ElencoArv(IDA).ToString}, My.Resources.Resources.folder232, False)
                            AddHandler BOpz.ItemClick, AddressOf PremoBottonePOP
                            ListaBS.Add(BOpz)
                        Next
                        ' The "remove from archive" entry reuses the ARCHIVIO action with "0". It
                        ' is offered only when the current menu entry already has a non-zero
                        ' archive number.
                        If _VoceMenu.NumeroArchivio <> 0 Then
                            BOpz = FM.AggiungiVocePopMenu(NT.TR("REMOVETOARC"), {"ARCHIVIO", "0"}, My.Resources.Resources.outbox32, False)
                            AddHandler BOpz.ItemClick, AddressOf PremoBottonePOP
                            ListaBS.Add(BOpz)
                        End If
                        FM.AggiungiMenuPopMenu(NT.TR("STORES"), My.Resources.Resources.folder24, ListaBS, True)
                    Else
                        Dim BOpz As DevExpress.XtraBars.BarItem
                        Dim ListaBS As New List(Of DevExpress.XtraBars.BarItem)
                        BOpz = FM.AggiungiVocePopMenu(NT.TR("UPGRADETOSTANDARD"), {"PASSSAABASIC"}, My.Resources.Resources.populate_database32, False)
                        ' The upgrade entry is drawn in bold Calibri 10 so it stands out from the
                        ' other submenu items.
                        BOpz.ItemAppearance.Normal.Font = New Font("Calibri", 10, FontStyle.Bold)
                        AddHandler BOpz.ItemClick, AddressOf PremoBottonePOP
                        ListaBS.Add(BOpz)
                        FM.AggiungiMenuPopMenu(NT.TR("STORES"), My.Resources.Resources.folder24, ListaBS, True)
                    End If
                End If
            End If
            If Editabile = False Then
                'Stampe
                Dim ElencoStampe = DB.ElencoStampe(NT.Sistema, _VoceMenu.Modulo.NomeTabella)
                Dim ListaBSot As New List(Of DevExpress.XtraBars.BarItem)
                ' Each print entry's value holds a label at index 0 and a number at index 1. A
                ' value of 0 picks the word-wrap icon and anything else picks the labels icon.
                ' Both kinds send {"STAMPA", key}.
                If ElencoStampe.Count > 0 Then
                    Dim ListaID As New List(Of String)(ElencoStampe.Keys)
                    For Each Chiave In ListaID
                        Dim BOpz As DevExpress.XtraBars.BarItem
                        If ElencoStampe(Chiave)(1) = 0 Then
                            BOpz = FM.AggiungiVocePopMenu(CStr(ElencoStampe(Chiave)(0)), {"STAMPA", Chiave}, My.Resources.Resources.word_wrap232, False)
                        Else
                            BOpz = FM.AggiungiVocePopMenu(CStr(ElencoStampe(Chiave)(0)), {"STAMPA", Chiave}, My.Resources.Resources.labels32, False)
                        End If
                        AddHandler BOpz.ItemClick, AddressOf PremoBottonePOP
                        ListaBSot.Add(BOpz)
                    Next
                    FM.AggiungiMenuPopMenu(NT.TR("PRINTER"), My.Resources.Resources.printer32, ListaBSot, True)
                End If
            End If
            If Editabile = False Then
                'Invia Mail da Modello
                Dim ListaCampiMail As New List(Of String)
                For Each NC In CTabella1.TabellaDB.ListaCampi
                    If CTabella1.TabellaDB.Campi(NC).TipoCampo = CDati.TipoCampo.Email Then
                        ListaCampiMail.Add(NC)
                    End If
                Next
                Dim ElencoMailRed As New List(Of Object())
                ' Single quotes in the table name are doubled so the name stays inside the SQL
                ' string literal. Deleted templates (eli=0 filter) are excluded, and results are
                ' sorted by mailname.
                Dim DTModelli As DataTable = NT.Sistema.Tabella("SELECT * FROM so_mails WHERE tablename='" & Replace(CTabella1.NomeTabella, "'", "''") & "' AND eli=0 ORDER by mailname")
                For Each RiM As DataRow In DTModelli.Rows
                    ' Only displayable templates are kept. Each one is stored as {mailname, gguid,
                    ' mailwindows}, and that array is later passed whole in the tag.
                    If NT.NPER(RiM.Item("displayable")) Then ElencoMailRed.Add({RiM.Item("mailname"), RiM.Item("gguid"), RiM.Item("mailwindows")})
                Next
                ' With no templates, the result is a flat list of "send to <address>" entries.
                ' With templates, each address gets its own submenu: first an EMPTY2 entry whose
                ' template slot is Nothing, then one entry per template. In both cases the row
                ' itself travels in the tag.
                If ElencoMailRed.Count = 0 Then
                    If ListaCampiMail.Count > 0 Then
                        Dim ListaBSot As New List(Of DevExpress.XtraBars.BarItem)
                        For Each NomeCampo In ListaCampiMail
                            If Riga(NomeCampo) <> "" Then
                                Dim BOpz As DevExpress.XtraBars.BarItem
                                BOpz = FM.AggiungiVocePopMenu(NT.TR("SENDTO") & " " & Riga(NomeCampo), {"INVIAMAIL", Riga(NomeCampo), Riga}, My.Resources.Resources.address32, False)
                                AddHandler BOpz.ItemClick, AddressOf PremoBottonePOP
                                ListaBSot.Add(BOpz)
                            End If
                        Next
                        ' Fields whose value is empty add nothing, so the SENDMAIL parent is
                        ' skipped when every address is empty.
                        If ListaBSot.Count > 0 Then
                            FM.AggiungiMenuPopMenu(NT.TR("SENDMAIL"), My.Resources.Resources.address_book32, ListaBSot, True)
                        End If
                    End If
                Else
                    If ListaCampiMail.Count > 0 Then
                        Dim ListaBSot As New List(Of DevExpress.XtraBars.BarItem)
                        For Each NomeCampo In ListaCampiMail
                            If Riga(NomeCampo) <> "" Then
                                Dim ListaBSot2 As New List(Of DevExpress.XtraBars.BarItem)
                                Dim BOpz As DevExpress.XtraBars.BarItem
                                BOpz = FM.AggiungiVocePopMenu(NT.TR("EMPTY2"), {"INVIAMAILTEMPLATE", Riga(NomeCampo), Nothing, Riga}, My.Resources.Resources.inbox32b, False)
                                AddHandler BOpz.ItemClick, AddressOf PremoBottonePOP
                                ListaBSot2.Add(BOpz)
                                For Each VM In ElencoMailRed
                                    BOpz = FM.AggiungiVocePopMenu(CStr(VM(0)), {"INVIAMAILTEMPLATE", Riga(NomeCampo), VM, Riga}, My.Resources.Resources.inbox32b, False)
                                    AddHandler BOpz.ItemClick, AddressOf PremoBottonePOP
                                    ListaBSot2.Add(BOpz)
                                Next
                                Dim BMenu As DevExpress.XtraBars.BarItem
                                BMenu = FM.AggiungiMenuPopMenu(NT.TR("SENDTO") & " " & Riga(NomeCampo), My.Resources.Resources.address32, ListaBSot2, False)
                                ListaBSot.Add(BMenu)
                            End If
                        Next
                        If ListaBSot.Count > 0 Then
                            FM.AggiungiMenuPopMenu(NT.TR("SENDMAIL"), My.Resources.Resources.address_book32, ListaBSot, True)
                        End If
                    End If
                End If
            End If
            If Editabile = False Then
                'Duplica
                Dim ListaBM As New List(Of DevExpress.XtraBars.BarItem)
                ' Duplication into the same table is offered only if the table is in
                ' NT.Sistema.ListaTabelle. Only schemes whose third element passes NT.NPER are
                ' kept.
                If NT.Sistema.ListaTabelle.Contains(CTabella1.NomeTabella) Then
                    Dim ElencoSchemi = NT.Sistema.ElencoSchemi(CTabella1.NomeTabella)
                    Dim NewElencoSchemi As New List(Of Object())
                    For Each SC In ElencoSchemi
                        If NT.NPER(SC(2)) Then NewElencoSchemi.Add(SC)
                    Next
                    ' With no usable scheme, one entry uses an empty scheme id and a {"" , table
                    ' name} pair, and it also needs the Editabile permission. With one or more
                    ' schemes, a submenu lists them, and each one passes its own scheme array as
                    ' the third tag element.
                    If NewElencoSchemi.Count = 0 Then
                        If NT.NPER(CTabella1.TabellaDB.Editabile) Then
                            Dim BOpz As DevExpress.XtraBars.BarItem
                            BOpz = FM.AggiungiVocePopMenu(CTabella1.TabellaDB.EtichettaNuovo, {"DUPLICARIGA", "", New Object() {"", CTabella1.NomeTabella}, Riga}, My.Resources.Resources.cms32, False)
                            AddHandler BOpz.ItemClick, AddressOf PremoBottonePOP
                            ListaBM.Add(BOpz)
                        End If
                    Else
                        Dim ListaBSot2 As New List(Of DevExpress.XtraBars.BarItem)
                        For Each SC In NewElencoSchemi
                            Dim BOpz As DevExpress.XtraBars.BarItem
                            BOpz = FM.AggiungiVocePopMenu(CStr(SC(1)), {"DUPLICARIGA", SC(0), SC, Riga}, My.Resources.Resources.cms32, False)
                            AddHandler BOpz.ItemClick, AddressOf PremoBottonePOP
                            ListaBSot2.Add(BOpz)
                        Next
                        Dim BMenu As DevExpress.XtraBars.BarItem
                        BMenu = FM.AggiungiMenuPopMenu(CTabella1.TabellaDB.EtichettaNuovo, My.Resources.Resources.table32, ListaBSot2, False)
                        ListaBM.Add(BMenu)
                    End If
                End If
                'Duplicate In Tabella 1 a n
                If (NT.Sistema.VersionePRO Or NT.SuperU Or NT.Sistema.Cloud) AndAlso CTabella1.TabellaDB.Parametri.ContainsKey("duplications_tables") Then
                    Dim ElencoTabellaSotto As New List(Of Object())
                    Dim ElencoTab As JArray = CTabella1.TabellaDB.Parametri("duplications_tables")
                    For Each TabSotto As JValue In ElencoTab
                        Dim RigheTab = DB.TabellaTabelle.Select("tablename='" & Replace(TabSotto.ToString, "'", "''") & "'")
                        If RigheTab.Count > 0 AndAlso NT.NPER(RigheTab(0)("displayable")) = True And NT.Sistema.ListaTabelle.Contains(TabSotto.ToString) Then
                            ElencoTabellaSotto.Add({RigheTab(0)("newlabel"), TabSotto.ToString})
                        End If
                    Next
                    If ElencoTabellaSotto.Count > 0 Then
                        For Each TabSotto In ElencoTabellaSotto
                            Dim ElencoSchemi = NT.Sistema.ElencoSchemi(TabSotto(1))
                            Dim NewElencoSchemi As New List(Of Object())
                            For Each SC In ElencoSchemi
                                If NT.NPER(SC(2)) Then NewElencoSchemi.Add(SC)
                            Next
                            ' Same choice as above, repeated per target table: a direct entry when
                            ' no scheme passes, otherwise a submenu of schemes. Here the third tag
                            ' element is always the {label, table} pair, not the scheme.
                            If NewElencoSchemi.Count = 0 Then
                                Dim BOpz As DevExpress.XtraBars.BarItem
                                BOpz = FM.AggiungiVocePopMenu(CStr(TabSotto(0)), {"DUPLICARIGA", "", TabSotto, Riga}, My.Resources.Resources.cms32, False)
                                AddHandler BOpz.ItemClick, AddressOf PremoBottonePOP
                                ListaBM.Add(BOpz)
                            Else
                                Dim ListaBSot2 As New List(Of DevExpress.XtraBars.BarItem)
                                For Each SC In NewElencoSchemi
                                    Dim BOpz As DevExpress.XtraBars.BarItem
                                    BOpz = FM.AggiungiVocePopMenu(CStr(SC(1)), {"DUPLICARIGA", SC(0), TabSotto, Riga}, My.Resources.Resources.cms32, False)
                                    AddHandler BOpz.ItemClick, AddressOf PremoBottonePOP
                                    ListaBSot2.Add(BOpz)
                                Next
                                Dim BMenu As DevExpress.XtraBars.BarItem
                                BMenu = FM.AggiungiMenuPopMenu(CStr(TabSotto(0)), My.Resources.Resources.table32, ListaBSot2, False)
                                ListaBM.Add(BMenu)
                            End If
                        Next
                    End If
                End If
                ' All same-table and other-table duplication entries share one DUPLICATEIN parent,
                ' which appears only if something was added.
                If ListaBM.Count > 0 Then
                    FM.AggiungiMenuPopMenu(NT.TR("DUPLICATEIN"), My.Resources.Resources.pathfinder_substract32, ListaBM, True)
                End If
            End If
            ' The wait cursor is restored before the popup opens. The catch block restores it as
            ' well, so an exception never leaves the wait cursor on. If no section added anything,
            ' no popup is shown.
            Me.Cursor = Cursors.Default
            If FM.BottoniMenuPop.Count > 0 Then
                FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
                FM.PM.ShowPopup(Control.MousePosition)
            End If
        Catch ex As System.Exception
            Me.Cursor = Cursors.Default
            Errore.CodiceErrore = "E899B" ' Errore nella creazione del menu
            Errore.MessaggioErrore = ex.Message
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End Try
    End Sub

    ''' <summary>
    ''' Right-clicks that hit no row give a Nothing row and are ignored. Otherwise the control's
    ''' Editabile setting picks which menu variant is built.
    ''' </summary>
    Private Sub CTabella1_ClickDestroRiga(Tabella As CTabella, Riga As DataRow, e As MouseEventArgs) Handles CTabella1.ClickDestroRiga
        If IsNothing(Riga) = False Then
            If Editabile = False Then
                CreaMenuDestro(Riga, False)
            Else
                CreaMenuDestro(Riga, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The gallery card size is scaled from the first size ever seen, not from the current one, so
    ''' repeated changes never compound.
    ''' </summary>
    Private Sub ZoomTrackBarControl1_EditValueChanged(sender As Object, e As EventArgs)
        If originalCardMinSize = Size.Empty Then
            originalCardMinSize = VistaGalleria.CardMinSize
        End If
        ' Scale factor = value/100 - 0.2. For example, a value of 100 gives 0.8, so a 200-wide
        ' card becomes 200 + 160 = 360. A value of 20 gives 0 and keeps the original size, and
        ' values under 20 shrink the card.
        Dim scaleFactor As Double = (CInt(Fix(zoomTrackBarControl1.EditValue)) / 100) - 0.2
        Dim scaledCardMinSize As New Size(originalCardMinSize.Width + CInt(Fix(originalCardMinSize.Width * scaleFactor)), originalCardMinSize.Height + CInt(Fix(originalCardMinSize.Height * scaleFactor)))
        ' The photo editor is kept 10 pixels narrower than the scaled card width.
        layoutViewField_colPhoto.EditorPreferredWidth = scaledCardMinSize.Width - 10
        VistaGalleria.CardMinSize = scaledCardMinSize
    End Sub
    ''' <summary>
    ''' The screen mouse position is converted to grid coordinates for the hit test. Double-clicks
    ''' outside a card are ignored. A card opens its detail by the row's gguid.
    ''' </summary>
    Private Sub VistaGalleria_DoubleClick(sender As Object, e As EventArgs)
        Dim view As LayoutView = CType(sender, LayoutView)
        Dim mousePos As Point = view.GridControl.PointToClient(Control.MousePosition)
        Dim hitInfo As LayoutViewHitInfo = view.CalcHitInfo(mousePos)
        If hitInfo.InCard Then
            Dim ClickedRow As DataRow = view.GetDataRow(hitInfo.RowHandle)
            FM.AggiungiDettaglio(Me, ClickedRow.Item("gguid"), VoceMenu.Modulo, PaginaTAB, Nothing, Errore)
        End If
    End Sub

    ''' <summary>
    ''' Right-clicking a gallery card always builds the non-editable menu variant, whatever the
    ''' Editabile setting. A hit with no data row is ignored.
    ''' </summary>
    Private Sub VistaGalleria_MouseDown(sender As Object, e As MouseEventArgs)
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            Dim view As LayoutView = CType(sender, LayoutView)
            Dim mousePos As Point = view.GridControl.PointToClient(Control.MousePosition)
            Dim hitInfo As LayoutViewHitInfo = view.CalcHitInfo(mousePos)
            If hitInfo.InCard Then
                Dim rowHandle As Integer = hitInfo.RowHandle
                Dim dataRow As DataRow = view.GetDataRow(rowHandle)
                If IsNothing(dataRow) = False Then CreaMenuDestro(dataRow, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Passes an empty string instead of a record gguid. Any error code other than E000 returned in
    ''' Errore is shown to the user.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs)
        FM.AggiungiDettaglio(SimpleButton2, "", _VoceMenu.Modulo, _PaginaTAB, Nothing, Errore)
        If Errore.CodiceErrore <> "E000" Then FM.VisualizzaErrore(Errore.MessaggioErrore)
    End Sub

    ''' <summary>
    ''' Totals are recomputed after every column filter. For map modules, the "punti" layer's data
    ''' source is also replaced by the rows that pass the filter.
    ''' </summary>
    Private Sub CTabella1_ColonneFiltrate() Handles CTabella1.ColonneFiltrate
        CalcolaTotali()
        If _VoceMenu.Modulo.TipoModulo = CDati.TipoModulo.Mappa Then
            Dim vectorLayer As VectorItemsLayer = CType(mapControl1.Layers("punti"), VectorItemsLayer)
            Dim ListDataAdapter As ListSourceDataAdapter = CType(vectorLayer.Data, ListSourceDataAdapter)
            If IsNothing(ListDataAdapter) = False Then
                ' Clone copies only the column schema, so the visible rows are copied in through
                ' ItemArray. A DataRow cannot be added to a second table directly.
                Dim NewTab As DataTable = CType(CTabella1.VistaGriglia.DataSource, DataView).Table.Clone
                ' Handles for which GetDataRow returns Nothing are skipped. Rows with zero
                ' latitude or zero longitude, read through the adapter's mapped column names, are
                ' left off the map.
                For i = 0 To CTabella1.VistaGriglia.RowCount
                    Dim RiFil As DataRow = CTabella1.VistaGriglia.GetDataRow(i)
                    If IsNothing(RiFil) = False Then
                        If RiFil(ListDataAdapter.Mappings.Latitude) <> 0 And RiFil(ListDataAdapter.Mappings.Longitude) <> 0 Then
                            Dim DR As DataRow = NewTab.NewRow
                            DR.ItemArray = RiFil.ItemArray
                            NewTab.Rows.Add(DR)
                        End If
                    End If
                Next
                ListDataAdapter.DataSource = NewTab
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fits the view to all points. With exactly one point, it uses zoom level 20 instead of the
    ''' fitted level. With no points, it leaves the map unchanged.
    ''' </summary>
    Private Sub CentraMappa()
        Dim vectorLayer As VectorItemsLayer = CType(mapControl1.Layers("punti"), VectorItemsLayer)
        If vectorLayer.Data.Count > 0 Then
            mapControl1.ZoomToFitLayerItems()
            If vectorLayer.Data.Items.Count = 1 Then mapControl1.ZoomLevel = 20
        End If
    End Sub
    ''' <summary>
    ''' The clicked map item's "gguid" attribute identifies the record whose detail is opened. This
    ''' is the same link the gallery double-click uses.
    ''' </summary>
    Private Sub mapControl1_MapItemDoubleClick(sender As Object, e As DevExpress.XtraMap.MapItemClickEventArgs)
        Dim IDF As String = e.Item.Attributes("gguid").Value
        FM.AggiungiDettaglio(SimpleButton2, IDF, _VoceMenu.Modulo, _PaginaTAB, Nothing, Errore)
    End Sub

End Class
