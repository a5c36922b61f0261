' Builds one DevExpress grid column from a CCampo field description, styles it, decides whether it
' may be edited, and attaches an in-cell editor chosen by the field's TipoCampo. The column is
' added to the given GridView before its editor is chosen, so it is already part of the view on
' every later return path, including the ones that return Nothing. Editors live in the
' GridControl's RepositoryItems collection, and most field types first search it for an item of
' the right class and Tag. As a result, columns on the same grid control share one editor,
' together with the handlers and settings it received when it was created. Popup helpers for tree,
' date and sub-table fields are kept in the BoxAlbero, BoxData and SottoTabelle dictionaries,
' keyed by the editor's Tag. Failures are reported through the ByRef errore and a Nothing result
' rather than by throwing.
Imports Newtonsoft.Json.Linq
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Mask
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid

Partial Friend Class CDati
    ''' <summary>
    ''' Returns the new column, or Nothing when the field type has no branch here or an exception is
    ''' caught; in both cases errore carries the message. Editabile is passed by value, so forcing
    ''' it to False below affects only this call. ControlloTabella may be Nothing: the column then
    ''' still gets its editor, but none of the handlers bound to the table control (DoubleClick,
    ''' EditValueChanged, ButtonPressed) are attached.
    ''' </summary>
    Public Function AggiungiColonnaGriglia(Sistema As CSistema, VistaGriglia As GridView, ControlloTabella As CTabella, Campo As CCampo, Editabile As Boolean, ByRef errore As CPocketSell.CErrore, Optional ImpilaColonne As Boolean = False) As GridColumn
        ' Clears errore first, so a caller reading it after a successful return does not see a
        ' message left by an earlier call. It is written again only by the Else branch, by the
        ' Catch block, or by the calls below that receive it (DB.RecuperaElenco, CaricaAlbero).
        errore.Reset()

        ' Every failure inside the body ends in the Catch below with code E026 and a Nothing
        ' result. This includes a Nothing Campo.Parametri reached by a case that reads it, a
        ' failed CInt on a Stile or Parametri value, and an invalid JSON shape.
        Try

            Dim Colonna As New GridColumn

            ' The names are lowercased on the Campo object itself before anything else reads them.
            ' FieldName, the tooltip, the table-specific combo Tags and the swatch image keys
            ' built below therefore all use the lowercase form.
            Campo.NomeTabella = LCase(Campo.NomeTabella)
            Campo.NomeCampo = LCase(Campo.NomeCampo)

            ' The caption comes from NT.TRD applied to EtichettaCampo2, while the tooltip shows
            ' the raw lowercase field name in square brackets; a field named Prezzo gets the
            ' ToolTip [prezzo].
            Colonna.Caption = NT.TRD(Campo.EtichettaCampo2)
            Colonna.FieldName = Campo.NomeCampo
            Colonna.ToolTip = "[" & Campo.NomeCampo & "]"

            ' Image and signature fields bind to a thumb_ column, and file fields to a file_
            ' column, instead of the field itself, so the bound data must expose those derived
            ' names. With NomeCampo foto the grid reads thumb_foto, while the tooltip set above
            ' still shows [foto].
            If Campo.TipoCampo = TipoCampo.Immagine Or Campo.TipoCampo = TipoCampo.Firma Then
                Colonna.FieldName = "thumb_" & Campo.NomeCampo
            End If

            If Campo.TipoCampo = TipoCampo.File Then
                Colonna.FieldName = "file_" & Campo.NomeCampo
            End If

            ' The column Tag holds whatever DB.CreaCCampoControllo returns for this field; the
            ' tree, date and sub-table popups below receive a separate result of the same call.
            Colonna.Tag = DB.CreaCCampoControllo(Campo)

            Colonna.Width = Campo.LarghezzaColonna
            ' Header text is set to wrap here, and again a few lines below together with vertical
            ' centring, so long captions break onto several header lines within LarghezzaColonna
            ' instead of being cut.
            Colonna.AppearanceHeader.Options.UseTextOptions = True
            Colonna.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap

            ' With ImpilaColonne the stored IndiceColonna is ignored and the column goes after
            ' those already in the view. With three columns present the new one gets VisibleIndex
            ' 3, so successive calls lay columns out in call order. The count is read before
            ' Columns.Add below, which is why it equals the next free position.
            If Not ImpilaColonne Then
                Colonna.VisibleIndex = Campo.IndiceColonna
            Else
                Colonna.VisibleIndex = VistaGriglia.Columns.Count
            End If

            ' UseForeColor and UseBackColor have to be on for the cell colours assigned next to
            ' take effect over the view's own appearance.
            Colonna.AppearanceCell.Options.UseForeColor = True
            Colonna.AppearanceCell.Options.UseBackColor = True

            ' Stile key CCS selects the cell background and CCT the text colour, each converted
            ' with CInt and passed to NT.COLORE. Without the key the column gets
            ' NT.ColoreSfondoColonna or NT.ColoreTestoColonna. A value that CInt cannot convert
            ' throws and ends in the Catch.
            If Campo.Stile.ContainsKey("CCS") Then
                Colonna.AppearanceCell.BackColor = NT.COLORE(CInt(Campo.Stile("CCS")))
            Else
                Colonna.AppearanceCell.BackColor = NT.ColoreSfondoColonna
            End If

            If Campo.Stile.ContainsKey("CCT") Then
                Colonna.AppearanceCell.ForeColor = NT.COLORE(CInt(Campo.Stile("CCT")))
            Else
                Colonna.AppearanceCell.ForeColor = NT.ColoreTestoColonna
            End If

            Colonna.AppearanceHeader.Options.UseTextOptions = True
            Colonna.AppearanceHeader.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            Colonna.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap

            ' An encrypted field is made read-only when Sistema.ChiaveCifratura holds no text,
            ' whatever the caller asked for. The changed Editabile then drives AllowEdit, the
            ' disabled colour, and the TextEditStyle or extra buttons chosen by the cases below.
            If Campo.Criptato And Sistema.ChiaveCifratura = "" Then
                Editabile = False
            End If

            ' AllowEdit is set from Editabile here, but the File, Firma, Immagine, Telefono,
            ' PosizioneGeografica, Link and Email branches later set it to True unconditionally.
            ' Their cells therefore always open the editor; for the button-edit types, read-only
            ' behaviour comes only from TextEditStyle.
            Colonna.OptionsColumn.AllowEdit = Editabile

            ' Only a column still using the default background is repainted with
            ' NT.ColoreDisattivatoCampo, so a colour chosen through CCS survives on read-only
            ' columns. This test must follow the colour selection above. It reads Editabile before
            ' the later AllowEdit overrides, so a read-only File or Immagine column gets the
            ' disabled colour even though its cells still open an editor.
            If Not Editabile And Colonna.AppearanceCell.BackColor = NT.ColoreSfondoColonna Then
                Colonna.AppearanceCell.BackColor = NT.ColoreDisattivatoCampo
            End If

            ' From here on the column belongs to the view even if the method later returns
            ' Nothing, as the Else branch and the Catch block do. A caller that discards a Nothing
            ' result still has the column in VistaGriglia.Columns.
            VistaGriglia.Columns.Add(Colonna)

            ' Campo.Ordinamento is applied as the column's sort order once the column is part of
            ' the view.
            Colonna.SortOrder = Campo.Ordinamento


            ' esite records whether the search of RepositoryItems found an editor to reuse. Each
            ' case resets it before its loop, and a True value makes the case leave through Exit
            ' Select, skipping both editor creation and list filling.
            Dim esite As Boolean = False


            ' Most cases follow one pattern: look for an existing repository item of the needed
            ' class whose Tag matches, reuse it, otherwise create one, register it in
            ' RepositoryItems, attach handlers and fill its items. A reused item keeps the
            ' handlers it received at creation, including the
            ' ControlloTabella.CambioValoreRepository target, and any setting that depended on
            ' Editabile in the call that created it.
            Select Case Campo.TipoCampo

                ' Note fields pick their editor from the view's RowHeight. At -1 an inline
                ' MemoEdit with AutoHeight and word wrap is used, tagged ##nota##. At any other
                ' height a MemoExEdit with its icon hidden is used instead, tagged ##notaa##, so
                ' the two kinds are never confused in the search.
                Case TipoCampo.Nota

                    If VistaGriglia.RowHeight = -1 Then

                        esite = False

                        For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                            If TypeOf edit Is RepositoryItemMemoEdit Then

                                Dim REdit As RepositoryItemMemoEdit = edit

                                If REdit.Tag = "##nota##" Then
                                    Colonna.ColumnEdit = REdit
                                    esite = True
                                    Exit For
                                End If
                            End If
                        Next

                        ' Exit Select jumps to Return Colonna after the Select, so a reused memo
                        ' editor is returned exactly as the first note column on this grid control
                        ' configured it.
                        If esite Then Exit Select


                        Dim REditBox As New RepositoryItemMemoEdit

                        REditBox.Tag = "##nota##"
                        REditBox.AutoHeight = True

                        REditBox.Appearance.Options.UseTextOptions = True
                        REditBox.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap

                        ' Handlers are attached only when a table control is supplied. A note
                        ' editor first created without one stays without DoubleClick and
                        ' EditValueChanged handlers for every later note column that reuses it on
                        ' this grid control.
                        If Not IsNothing(ControlloTabella) Then
                            AddHandler REditBox.DoubleClick, AddressOf ApriNota
                            AddHandler REditBox.EditValueChanged, AddressOf ControlloTabella.CambioValoreRepository
                        End If

                        VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                        Colonna.ColumnEdit = REditBox

                    Else

                        esite = False

                        For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                            If TypeOf edit Is RepositoryItemMemoExEdit Then

                                Dim REdit As RepositoryItemMemoExEdit = edit

                                If REdit.Tag = "##notaa##" Then
                                    Colonna.ColumnEdit = REdit
                                    esite = True
                                    Exit For
                                End If
                            End If
                        Next

                        If esite Then Exit Select


                        ' The popup variant mirrors the inline memo's wrap and handler setup;
                        ' ShowIcon False removes the editor's icon from the cell.
                        Dim REditBox As New RepositoryItemMemoExEdit

                        REditBox.Tag = "##notaa##"
                        REditBox.ShowIcon = False
                        REditBox.AutoHeight = True

                        REditBox.Appearance.Options.UseTextOptions = True
                        REditBox.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap

                        If Not IsNothing(ControlloTabella) Then
                            AddHandler REditBox.DoubleClick, AddressOf ApriNota
                            AddHandler REditBox.EditValueChanged, AddressOf ControlloTabella.CambioValoreRepository
                        End If

                        VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                        Colonna.ColumnEdit = REditBox

                    End If

                ' File cells use a ButtonEdit stripped of all its buttons and with typing
                ' disabled, so the cell shows the file_ value and reacts only to clicks. ClickFile
                ' is attached even when no ControlloTabella is given, unlike DoubleClick and
                ' EditValueChanged.
                Case TipoCampo.File

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemButtonEdit Then
                            Dim REdit As RepositoryItemButtonEdit = edit
                            If REdit.Tag = "##file##" Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    If Not esite Then

                        Dim REdit As New RepositoryItemButtonEdit

                        REdit.Buttons.Clear()

                        REdit.TextEditStyle = TextEditStyles.DisableTextEditor

                        REdit.Tag = "##file##"
                        AddHandler REdit.Click, AddressOf ClickFile

                        If Not IsNothing(ControlloTabella) Then
                            AddHandler REdit.DoubleClick, AddressOf ApriFile
                            AddHandler REdit.EditValueChanged, AddressOf ControlloTabella.CambioValoreRepository
                        End If

                        VistaGriglia.GridControl.RepositoryItems.Add(REdit)

                        Colonna.ColumnEdit = REdit

                    End If

                    ' Set after the editor is chosen, overriding the AllowEdit computed from
                    ' Editabile, so the cell editor can be activated even when Editabile is False.
                    Colonna.OptionsColumn.AllowEdit = True

                ' Signature and image fields both use RepositoryItemPictureEdit, so only the Tag
                ' (##firma## or ##immagine##) keeps them on separate editors with different Click
                ' handlers. NullText is a single space so an empty cell shows blank, and Squeeze
                ' shrinks large pictures to fit the cell without enlarging small ones.
                Case TipoCampo.Firma

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemPictureEdit Then

                            Dim REdit As RepositoryItemPictureEdit = edit

                            If REdit.Tag = "##firma##" Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    If Not esite Then

                        Dim REdit As New RepositoryItemPictureEdit

                        REdit.Tag = "##firma##"

                        REdit.ShowMenu = False
                        REdit.NullText = " "
                        REdit.SizeMode = PictureSizeMode.Squeeze

                        AddHandler REdit.Click, AddressOf ClickFirma

                        If Not IsNothing(ControlloTabella) Then
                            AddHandler REdit.DoubleClick, AddressOf ApriFirma
                            AddHandler REdit.EditValueChanged, AddressOf ControlloTabella.CambioValoreRepository
                        End If

                        VistaGriglia.GridControl.RepositoryItems.Add(REdit)

                        Colonna.ColumnEdit = REdit

                    End If

                    Colonna.OptionsColumn.AllowEdit = True

                Case TipoCampo.Immagine

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemPictureEdit Then

                            Dim REdit As RepositoryItemPictureEdit = edit

                            If REdit.Tag = "##immagine##" Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    If Not esite Then

                        Dim REdit As New RepositoryItemPictureEdit

                        REdit.Tag = "##immagine##"

                        REdit.ShowMenu = False
                        REdit.NullText = " "
                        REdit.SizeMode = PictureSizeMode.Squeeze

                        AddHandler REdit.Click, AddressOf ClickImmagine

                        If Not IsNothing(ControlloTabella) Then
                            AddHandler REdit.DoubleClick, AddressOf ApriImmagine
                            AddHandler REdit.EditValueChanged, AddressOf ControlloTabella.CambioValoreRepository
                        End If

                        VistaGriglia.GridControl.RepositoryItems.Add(REdit)

                        Colonna.ColumnEdit = REdit

                    End If

                    ' As for signatures and files, picture cells stay activatable whatever
                    ' Editabile was; ClickImmagine is attached unconditionally, DoubleClick only
                    ' when a table control exists.
                    Colonna.OptionsColumn.AllowEdit = True

                ' Telephone cells share one ButtonEdit tagged ##telefono## per grid control. A new
                ' RepositoryItemButtonEdit already holds one default button, which is why
                ' Buttons(0) can be turned into a glyph button with the telefono10 image without
                ' adding one first.
                Case TipoCampo.Telefono

                    Colonna.OptionsColumn.AllowEdit = True

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemButtonEdit Then
                            Dim REdit As RepositoryItemButtonEdit = edit
                            If REdit.Tag = "##telefono##" Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    If esite Then Exit Select

                    Dim REditBox As New RepositoryItemButtonEdit

                    REditBox.Tag = "##telefono##"

                    REditBox.Buttons(0).Kind = ButtonPredefines.Glyph
                    REditBox.Buttons(0).Image = My.Resources.Resources.telefono10

                    ' Editabile decides only whether the number can be typed; the glyph button and
                    ' BottoneInvioTelefono stay active either way. Because the editor is shared,
                    ' the first telephone column on the grid control fixes this style for the
                    ' others.
                    If Editabile Then
                        REditBox.TextEditStyle = TextEditStyles.Standard
                    Else
                        REditBox.TextEditStyle = TextEditStyles.DisableTextEditor
                    End If

                    ' No EditValueChanged handler is attached for telephone, geographic-position,
                    ' link and email editors. Changes typed there do not reach
                    ' ControlloTabella.CambioValoreRepository through the editor, unlike the list,
                    ' check and picture types.
                    AddHandler REditBox.ButtonClick, AddressOf BottoneInvioTelefono

                    If Not IsNothing(ControlloTabella) Then
                        AddHandler REditBox.DoubleClick, AddressOf ApriTelefono
                    End If

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                    Colonna.ColumnEdit = REditBox

                ' State lists need a Campo.Parametri with at least one entry; otherwise the column
                ' is returned with no ColumnEdit and keeps the grid's default editor. The list
                ' name in Parametri("glist") becomes the Tag, so every column on the grid control
                ' that shows the same list shares one ImageComboBox.
                Case TipoCampo.ElencoStati

                    If IsNothing(Campo.Parametri) Then Return Colonna
                    If Campo.Parametri.Count = 0 Then Return Colonna


                    Dim ne As String = Campo.Parametri("glist")

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemImageComboBox Then

                            Dim REdit As RepositoryItemImageComboBox = edit

                            If REdit.Tag = ne Then

                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For

                            End If

                        End If
                    Next

                    If esite Then Exit Select

                    Dim REditBox As New RepositoryItemImageComboBox

                    REditBox.Tag = ne

                    ' When editable, an Ellipsis button is added next to the combo's own drop-down
                    ' button. With a table control its press goes to
                    ' ControlloTabella.BottoneElenco through ButtonPressed.
                    If Editabile Then
                        REditBox.Buttons.Add(New DevExpress.XtraEditors.Controls.EditorButton(ButtonPredefines.Ellipsis))
                    End If

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                    If Not IsNothing(ControlloTabella) Then
                        AddHandler REditBox.DoubleClick, AddressOf ApriElenco
                        AddHandler REditBox.EditValueChanged, AddressOf ControlloTabella.CambioValoreRepository
                        AddHandler REditBox.ButtonPressed, AddressOf ControlloTabella.BottoneElenco
                    End If

                    Colonna.ColumnEdit = REditBox

                    ' Item images come from FM.ElencoImmagini, which this case also extends with
                    ' new swatches, so the ImageIndex values computed below refer to positions in
                    ' that same list.
                    REditBox.LargeImages = FM.ElencoImmagini
                    REditBox.SmallImages = FM.ElencoImmagini

                    ' Typing is off, so a value can only be chosen from the items built below.
                    REditBox.TextEditStyle = TextEditStyles.DisableTextEditor

                    ' Each returned row must carry a v entry, used as the item value and, through
                    ' NT.TRD, as its description, and a c entry passed to NT.COLORE for the colour
                    ' swatch. errore is handed on; whatever DB.RecuperaElenco leaves there stays
                    ' set while the method goes on and returns the column.
                    Dim Valori As List(Of Dictionary(Of String, Object)) = DB.RecuperaElenco(Campo.Parametri("glist"), NT.Sistema, errore)

                    With Valori

                        For Each r As Dictionary(Of String, Object) In Valori

                            ' Swatches are keyed by table|field|value, such as
                            ' ordini|stato|Aperto, so the same value in another field or table
                            ' gets its own square. The loop walks every key and keeps the index of
                            ' the last match; when nothing matches, i ends equal to the number of
                            ' images in the list.
                            Dim ChiaveImmagine As String = Campo.NomeTabella & "|" & Campo.NomeCampo & "|" & r("v").ToString
                            Dim posImmagine As Integer = -1
                            Dim i As Integer = 0
                            For Each k As String In FM.ElencoImmagini.Images.Keys
                                If k = ChiaveImmagine Then posImmagine = i
                                i += 1
                            Next


                            Dim x As New DevExpress.XtraEditors.Controls.ImageComboBoxItem()
                            x.Description = NT.TRD(r("v").ToString)
                            x.Value = r("v").ToString

                            Dim col As Color = NT.COLORE(r("c"))

                            ' A missing swatch is drawn as a 16×16 bitmap filled from (1,1), which
                            ' leaves the top row and left column of pixels unpainted, and is
                            ' appended to FM.ElencoImmagini. An appended image takes the next
                            ' index, which is exactly the i counted above: with 7 images (indexes
                            ' 0 to 6) the new swatch gets index 7.
                            If posImmagine = -1 Then

                                Dim img As New Bitmap(16, 16)
                                Using grafico As Graphics = Graphics.FromImage(img)

                                Using myBrush As New SolidBrush(col)
                                    grafico.FillRectangle(myBrush, 1, 1, 16, 16)
                                End Using
                                End Using

                                FM.ElencoImmagini.AddImage(img, ChiaveImmagine)

                                x.ImageIndex = i

                            Else

                                x.ImageIndex = posImmagine

                            End If

                            ' The stored value is the raw v text; only Description passes through
                            ' NT.TRD, so the cell keeps the untranslated value while showing the
                            ' translated one.
                            x.Value = r("v").ToString
                            REditBox.Items.Add(x)

                        Next

                    End With

                ' Text fields get their own editor only when editable and Parametri holds a
                ' positive NCAR; otherwise Exit Select leaves the grid's default editor in place.
                ' Existing TextEdit items are matched on MaxLength alone, with no Tag, so all text
                ' columns with the same limit (say NCAR 50) share one editor with MaxLength 50.
                Case TipoCampo.Testo

                    If Not Editabile Then
                        Exit Select
                    End If

                    ' Campo.Parametri must not be Nothing on this path, or the ContainsKey call
                    ' throws and the method returns Nothing through the Catch.
                    If Not Campo.Parametri.ContainsKey("NCAR") Then
                        Exit Select
                    End If

                    If Not Campo.Parametri("NCAR") > 0 Then
                        Exit Select
                    End If

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemTextEdit Then
                            Dim REdit As RepositoryItemTextEdit = edit
                            If REdit.MaxLength = Campo.Parametri("NCAR") Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    If esite Then Exit Select

                    Dim REditBox As New RepositoryItemTextEdit

                    REditBox.MaxLength = Campo.Parametri("NCAR")

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                    Colonna.ColumnEdit = REditBox


                ' Built like the telephone editor, with tag ##posizionegeografica##, the mondo10
                ' glyph and BottonePosizioneGeografica on the button; Editabile again controls
                ' only typing, and only for the column that creates the editor.
                Case TipoCampo.PosizioneGeografica

                    Colonna.OptionsColumn.AllowEdit = True

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemButtonEdit Then
                            Dim REdit As RepositoryItemButtonEdit = edit
                            If REdit.Tag = "##posizionegeografica##" Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    If esite Then Exit Select

                    Dim REditBox As New RepositoryItemButtonEdit

                    REditBox.Tag = "##posizionegeografica##"

                    REditBox.Buttons(0).Kind = ButtonPredefines.Glyph
                    REditBox.Buttons(0).Image = My.Resources.Resources.mondo10

                    If Editabile Then
                        REditBox.TextEditStyle = TextEditStyles.Standard
                    Else
                        REditBox.TextEditStyle = TextEditStyles.DisableTextEditor
                    End If

                    AddHandler REditBox.ButtonClick, AddressOf BottonePosizioneGeografica

                    If Not IsNothing(ControlloTabella) Then
                        AddHandler REditBox.DoubleClick, AddressOf ApriPosizioneGeografica
                    End If

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                    Colonna.ColumnEdit = REditBox

                ' Allocator names are read once per grid control, when the combo tagged
                ' ##ripartitori## is first created, taking rows whose eli is 0 in allocatorname
                ' order; names added to the table later do not appear in an already-built combo.
                ' Each item is a CValoriElenco whose Valore is the raw name and whose Descrizione
                ' is that name passed through NT.TRD. No handlers are attached.
                Case TipoCampo.RipartitoreValore

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemComboBox Then
                            Dim REdit As RepositoryItemComboBox = edit
                            If REdit.Tag = "##ripartitori##" Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    If esite Then Exit Select

                    Dim REditBox As New RepositoryItemComboBox

                    REditBox.Tag = "##ripartitori##"
                    REditBox.TextEditStyle = TextEditStyles.DisableTextEditor

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                    Colonna.ColumnEdit = REditBox

                    Dim DatiRipartitori As DataTable
                    DatiRipartitori = Sistema.Tabella("SELECT allocatorname FROM so_allocators WHERE eli=0 ORDER BY allocatorname")

                    For Each Ripartitore As DataRow In DatiRipartitori.Rows
                        REditBox.Items.Add(New CValoriElenco With {.Valore = Ripartitore("allocatorname"), .Descrizione = NT.TRD(Ripartitore("allocatorname"))})
                    Next

                ' The combo lists the keys of ElencoTipoCampi(False), ordered by List.Sort with
                ' the default string comparer; the dictionary's values are not used here.
                Case TipoCampo.ElencoTipiCampi

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemComboBox Then
                            Dim REdit As RepositoryItemComboBox = edit
                            If REdit.Tag = "##tipicampi##" Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    If esite Then Exit Select

                    Dim REditBox As New RepositoryItemComboBox

                    REditBox.Tag = "##tipicampi##"
                    REditBox.TextEditStyle = TextEditStyles.DisableTextEditor

                    If Not IsNothing(ControlloTabella) Then
                        AddHandler REditBox.DoubleClick, AddressOf ApriTipoCampo
                        AddHandler REditBox.EditValueChanged, AddressOf ControlloTabella.CambioValoreRepository
                    End If

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                    Colonna.ColumnEdit = REditBox

                    Dim ElencoTipi As New List(Of String)(ElencoTipoCampi(False).Keys)
                    ElencoTipi.Sort()

                    If ElencoTipi.Count > 0 Then
                        For Each NomeTipo As String In ElencoTipi
                            REditBox.Items.Add(NomeTipo)
                        Next
                    End If

                ' No reuse search is done: every call adds another HyperLinkEdit carrying the same
                ' Tag to RepositoryItems, and no handlers are attached to it.
                Case TipoCampo.LinkImpostazioni

                    Dim REdit As New RepositoryItemHyperLinkEdit

                    REdit.Tag = "##linkimpostazione##"

                    VistaGriglia.GridControl.RepositoryItems.Add(REdit)

                    Colonna.ColumnEdit = REdit

                ' Same pattern as telephone: one ButtonEdit tagged ##link## with the rete16 glyph,
                ' button presses routed to BottoneURL, DoubleClick to ApriURL only with a table
                ' control.
                Case TipoCampo.Link

                    Colonna.OptionsColumn.AllowEdit = True

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemButtonEdit Then
                            Dim REdit As RepositoryItemButtonEdit = edit
                            If REdit.Tag = "##link##" Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    If esite Then Exit Select

                    Dim REditBox As New RepositoryItemButtonEdit

                    REditBox.Tag = "##link##"

                    REditBox.Buttons(0).Kind = ButtonPredefines.Glyph
                    REditBox.Buttons(0).Image = My.Resources.Resources.rete16

                    If Editabile Then
                        REditBox.TextEditStyle = TextEditStyles.Standard
                    Else
                        REditBox.TextEditStyle = TextEditStyles.DisableTextEditor
                    End If

                    AddHandler REditBox.ButtonClick, AddressOf BottoneURL

                    If Not IsNothing(ControlloTabella) Then
                        AddHandler REditBox.DoubleClick, AddressOf ApriURL
                    End If

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                    Colonna.ColumnEdit = REditBox

                ' Email editor: glyph mail10, ButtonClick to BottoneInvioMail, DoubleClick to
                ' ApriEmail when a table control exists. The AllowEdit override on the first line
                ' lets the cell editor open on read-only columns too.
                Case TipoCampo.Email

                    Colonna.OptionsColumn.AllowEdit = True

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemButtonEdit Then
                            Dim REdit As RepositoryItemButtonEdit = edit
                            If REdit.Tag = "##email##" Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    If esite Then Exit Select

                    Dim REditBox As New RepositoryItemButtonEdit

                    REditBox.Tag = "##email##"

                    REditBox.Buttons(0).Kind = ButtonPredefines.Glyph
                    REditBox.Buttons(0).Image = My.Resources.Resources.mail10

                    If Editabile Then
                        REditBox.TextEditStyle = TextEditStyles.Standard
                    Else
                        REditBox.TextEditStyle = TextEditStyles.DisableTextEditor
                    End If

                    AddHandler REditBox.ButtonClick, AddressOf BottoneInvioMail

                    If Not IsNothing(ControlloTabella) Then
                        AddHandler REditBox.DoubleClick, AddressOf ApriEmail
                    End If

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                    Colonna.ColumnEdit = REditBox


                ' Tree fields always get a new ButtonEdit, with no search of RepositoryItems,
                ' tagged with the field's GGUID followed by G. Its single Combo button carries Tag
                ' "0", and typing is disabled.
                Case TipoCampo.Albero

                    Dim REditBox As New RepositoryItemButtonEdit

                    REditBox.Tag = Campo.GGUID & "G"

                    REditBox.Buttons.Clear()
                    REditBox.TextEditStyle = TextEditStyles.DisableTextEditor


                    Dim btn As New EditorButton
                    btn.Kind = ButtonPredefines.Combo
                    btn.Tag = "0"

                    REditBox.Buttons.Add(btn)

                    If Not IsNothing(ControlloTabella) Then

                        ' ElencoCampiDaTradurre gets an empty map for this column's FieldName if
                        ' none exists; this branch adds no entries to it.
                        If Not ControlloTabella.ElencoCampiDaTradurre.ContainsKey(Colonna.FieldName) Then
                            ControlloTabella.ElencoCampiDaTradurre.Add(Colonna.FieldName, New Dictionary(Of String, CValoriElenco))
                        End If

                    End If

                    ' The CBoxAlbero popup is built once per Tag and cached in BoxAlbero, so later
                    ' tree columns for the same field on this CDati instance find it there and
                    ' skip this block. It is hosted in a ToolStripDropDown through a
                    ' ToolStripControlHost and starts with no parent control, parent table or
                    ' current row.
                    If Not BoxAlbero.ContainsKey(REditBox.Tag) Then

                        Dim MalbeBox As New CBoxAlbero

                        ' The tree is loaded only when Parametri has a TREE key; errore is handed
                        ' to CaricaAlbero, and whatever it records there stays set while the
                        ' method goes on and returns the column.
                        If Campo.Parametri.ContainsKey("TREE") Then MalbeBox.CaricaAlbero(Campo.Parametri("TREE"), errore)

                        MalbeBox.Campo = DB.CreaCCampoControllo(Campo)

                        Dim Contenitore As New ToolStripDropDown
                        MalbeBox.Contenitore = Contenitore
                        MalbeBox.ControlloPadre = Nothing
                        MalbeBox.TabellaPadre = Nothing
                        MalbeBox.RigaAttuale = Nothing
                        Dim MalbeHost As New ToolStripControlHost(MalbeBox)
                        Contenitore.Items.Add(MalbeHost)

                        BoxAlbero.Add(REditBox.Tag, MalbeBox)

                    End If

                    AddHandler REditBox.ButtonClick, AddressOf BottoneSceltaAlbero

                    If Not IsNothing(ControlloTabella) Then
                        AddHandler REditBox.DoubleClick, AddressOf ApriAlbero
                        AddHandler REditBox.EditValueChanged, AddressOf ControlloTabella.CambioValoreRepository
                    End If

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)
                    Colonna.ColumnEdit = REditBox

                ' Document states use the field's GGUID as Tag, so an editor is shared only among
                ' columns of the same field on this grid control. Parametri must exist; when it is
                ' empty the editor is still created but gets no items.
                Case TipoCampo.StatoDocumento

                    If IsNothing(Campo.Parametri) Then Return Colonna

                    Dim ne As String = Campo.GGUID

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemImageComboBox Then
                            Dim REdit As RepositoryItemImageComboBox = edit
                            If REdit.Tag = ne Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    If esite Then Exit Select


                    Dim REditBox As New RepositoryItemImageComboBox

                    REditBox.Tag = ne

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                    If Not IsNothing(ControlloTabella) Then
                        AddHandler REditBox.DoubleClick, AddressOf ApriStatoDocumento
                        AddHandler REditBox.EditValueChanged, AddressOf ControlloTabella.CambioValoreRepository
                    End If

                    Colonna.ColumnEdit = REditBox

                    REditBox.LargeImages = FM.ElencoImmagini

                    REditBox.SmallImages = FM.ElencoImmagini

                    If Campo.Parametri.Count > 0 Then

                        ' Parametri("state") is read as a JArray whose elements are JObjects with
                        ' statename and statecolor; statecolor goes through CInt before NT.COLORE.
                        ' A non-empty Parametri without a usable state array, or an element of
                        ' another shape, throws and ends in the Catch.
                        Dim Valori As JArray = Campo.Parametri("state")

                        Dim i As Integer = 0
                        Dim posImmagine As Integer = -1

                        Using itemd As IEnumerator(Of JToken) = Valori.GetEnumerator()
                            While itemd.MoveNext()
                                Dim sd As JObject = itemd.Current

                                Dim ChiaveImmagine As String = Campo.NomeTabella & "|" & Campo.NomeCampo & "|" & sd("statename").ToString

                                ' i and posImmagine are declared outside the While loop, so they
                                ' must be reset for each state; without the reset the count would
                                ' grow from the previous state and a new swatch would get a wrong
                                ' ImageIndex. With 4 images present and no key for Chiuso, the
                                ' loop ends at i = 4 and the swatch is appended at index 4.
                                i = 0
                                posImmagine = -1

                                For Each k As String In FM.ElencoImmagini.Images.Keys
                                    If k = ChiaveImmagine Then posImmagine = i
                                    i += 1
                                Next

                                Dim x As New ImageComboBoxItem
                                x.Description = NT.TRD(sd("statename").ToString)


                                Dim col As Color = NT.COLORE(CInt(sd("statecolor")))

                                If posImmagine = -1 Then

                                    Dim img As New Bitmap(16, 16)
                                    Using grafico As Graphics = Graphics.FromImage(img)

                                    Using myBrush As New SolidBrush(col)
                                        grafico.FillRectangle(myBrush, 1, 1, 16, 16)
                                    End Using
                                    End Using

                                    FM.ElencoImmagini.AddImage(img, ChiaveImmagine)

                                    x.ImageIndex = i

                                Else

                                    x.ImageIndex = posImmagine

                                End If

                                ' Value and description both derive from statename; only the
                                ' description passes through NT.TRD.
                                x.Value = sd("statename").ToString
                                REditBox.Items.Add(x)

                            End While
                        End Using

                    End If

                ' Stile("dtype") chooses a standard .NET date/time format letter: data or date
                ' give d, ora or time give t, dataora and any other text give g, and a field
                ' without dtype also gets g. The initial value "data" is always replaced. For
                ' example, dtype ora yields EditMask t and DisplayFormat t, so the cell shows only
                ' the time.
                Case TipoCampo.Data

                    Dim tipo As String = "data"

                    If Campo.Stile.ContainsKey("dtype") Then
                        tipo = Campo.Stile("dtype")
                        Select Case tipo
                            Case "data", "date"
                                tipo = "d"
                            Case "ora", "time"
                                tipo = "t"
                            Case "dataora"
                                tipo = "g"
                            Case Else
                                tipo = "g"
                        End Select
                    Else
                        tipo = "g"
                    End If

                    ' Date editors are never reused: each call creates one with a fresh GUID as
                    ' Tag, so columns never share a CBoxData, even for the same field, and BoxData
                    ' gains one entry per call without risk of a duplicate key.
                    Dim REditBox As New RepositoryItemButtonEdit
                    REditBox.Tag = Guid.NewGuid.ToString
                    REditBox.Buttons.Clear()

                    Dim btn As New EditorButton
                    btn.Kind = ButtonPredefines.Combo
                    btn.Tag = "0"

                    REditBox.Buttons.Add(btn)

                    ' The DateTime mask uses the same format letter as the column's DisplayFormat
                    ' set below, so the text while editing and while browsing follows one pattern.
                    REditBox.Mask.MaskType = MaskType.DateTime
                    REditBox.Mask.EditMask = tipo

                    ' The CBoxData popup receives the format letter through TipoCalendario and,
                    ' like the tree popup, is hosted in a ToolStripDropDown with no parent
                    ' control, table or row; it is stored in BoxData under the editor Tag.
                    Dim MalbeBox As New CBoxData

                    MalbeBox.Campo = DB.CreaCCampoControllo(Campo)

                    Dim Contenitore As New ToolStripDropDown
                    MalbeBox.Contenitore = Contenitore
                    MalbeBox.TipoCalendario = tipo
                    MalbeBox.ControlloPadre = Nothing
                    MalbeBox.TabellaPadre = Nothing
                    MalbeBox.RigaAttuale = Nothing
                    Dim MalbeHost As New ToolStripControlHost(MalbeBox)
                    Contenitore.Items.Add(MalbeHost)

                    AddHandler REditBox.ButtonClick, AddressOf BottoneSceltaData

                    If Not IsNothing(ControlloTabella) Then

                        AddHandler REditBox.DoubleClick, AddressOf ApriData

                    End If

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                    Colonna.ColumnEdit = REditBox

                    Colonna.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
                    Colonna.DisplayFormat.FormatString = tipo

                    BoxData.Add(REditBox.Tag, MalbeBox)

                ' Sub-table fields get a custom editor only when editable; a read-only one keeps
                ' the grid's default editor. The three buttons are a Combo, an Ellipsis and a Plus
                ' button tagged "0", "1" and "2", and the visibility rules below address them by
                ' these positions.
                Case TipoCampo.SottoTabella

                    If Not Editabile Then
                        Exit Select
                    End If

                    Dim REditBox As New RepositoryItemButtonEdit

                    REditBox.Buttons.Clear()

                    Dim btnelim As New EditorButton
                    btnelim.Kind = ButtonPredefines.Combo
                    btnelim.Tag = "0"

                    REditBox.Buttons.Add(btnelim)

                    Dim btnedit As New EditorButton
                    btnedit.Kind = ButtonPredefines.Ellipsis
                    btnedit.Tag = "1"

                    REditBox.Buttons.Add(btnedit)

                    Dim btninfo As New EditorButton
                    btninfo.Kind = ButtonPredefines.Plus
                    btninfo.Tag = "2"

                    REditBox.Buttons.Add(btninfo)

                    ' The Tag, GGUID followed by G, keys the SottoTabelle cache. No search of
                    ' RepositoryItems is done, so each call adds another editor, while the
                    ' CBOXSottoTabella popup is built only once per field on this CDati instance.
                    REditBox.Tag = Campo.GGUID & "G"

                    If Not SottoTabelle.ContainsKey(REditBox.Tag) Then

                        Dim MalbeBox As New CBOXSottoTabella

                        MalbeBox.Campo = DB.CreaCCampoControllo(Campo)

                        Dim Contenitore As New ToolStripDropDown
                        MalbeBox.Contenitore = Contenitore
                        MalbeBox.ControlloPadre = Nothing
                        MalbeBox.TabellaPadre = Nothing
                        Dim MalbeHost As New ToolStripControlHost(MalbeBox)
                        Contenitore.Items.Add(MalbeHost)

                        SottoTabelle.Add(REditBox.Tag, MalbeBox)

                    End If
                    ' EditValueChanging and ButtonClick are attached whether or not a table
                    ' control is supplied; only DoubleClick depends on it.
                    AddHandler REditBox.EditValueChanging, AddressOf CambiamentoRigaSottoTabella
                    AddHandler REditBox.ButtonClick, AddressOf BottoneRigaSottoTabella

                    If Not IsNothing(ControlloTabella) Then
                        AddHandler REditBox.DoubleClick, AddressOf ApriSottoTabella
                    End If

                    REditBox.TextEditStyle = TextEditStyles.DisableTextEditor

                    ' A non-zero Parametri txt lets the user type into the cell. With no ntab key,
                    ' or an ntab for which DB.EsisteTabella returns False, all three buttons are
                    ' hidden. For an existing table, the Plus button is hidden when
                    ' NT.NPER(tab.Editabile) is False, and all three when
                    ' NT.NPER(tab.Visualizzabile) is False. When Parametri itself is Nothing every
                    ' button stays visible.
                    If Not IsNothing(Campo.Parametri) Then
                        If Campo.Parametri.ContainsKey("txt") Then
                            If CInt(Campo.Parametri("txt")) <> 0 Then REditBox.TextEditStyle = TextEditStyles.Standard
                        End If

                        If Campo.Parametri.ContainsKey("ntab") Then

                            If DB.EsisteTabella(Campo.Parametri("ntab"), Sistema) Then
                                Dim tab As CTabellaDB = DB.CreaCTabellaDB(NT.Sistema, Campo.Parametri("ntab"))
                                If Not NT.NPER(tab.Editabile) Then REditBox.Buttons(2).Visible = False
                                If Not NT.NPER(tab.Visualizzabile) Then
                                    REditBox.Buttons(0).Visible = False
                                    REditBox.Buttons(1).Visible = False
                                    REditBox.Buttons(2).Visible = False
                                End If
                            Else
                                REditBox.Buttons(0).Visible = False
                                REditBox.Buttons(1).Visible = False
                                REditBox.Buttons(2).Visible = False
                            End If
                        Else
                            REditBox.Buttons(0).Visible = False
                            REditBox.Buttons(1).Visible = False
                            REditBox.Buttons(2).Visible = False
                        End If

                    End If

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                    Colonna.ColumnEdit = REditBox

                ' The users combo is shared under the Tag #elencoutenti#, so the onlyeasy choice
                ' of the first users column created on a grid control also applies to later ones.
                ' Items are the values of Sistema.ListaUtenti, or of Sistema.ListaUtentiEasy when
                ' NT.CONVBO turns Parametri onlyeasy into True, added in sorted key order.
                Case TipoCampo.ElencoUtenti

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemComboBox Then
                            Dim REdit As RepositoryItemComboBox = edit
                            If REdit.Tag = "#elencoutenti#" Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    If esite Then Exit Select

                    Dim REditBox As New RepositoryItemComboBox

                    REditBox.Tag = "#elencoutenti#"

                    REditBox.TextEditStyle = TextEditStyles.DisableTextEditor

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                    If Not IsNothing(ControlloTabella) Then
                        AddHandler REditBox.EditValueChanged, AddressOf ControlloTabella.CambioValoreRepository
                    End If

                    Colonna.ColumnEdit = REditBox

                    Dim FiltroValoriEasy As Boolean = False

                    If Campo.Parametri.ContainsKey("onlyeasy") Then
                        FiltroValoriEasy = NT.CONVBO(Campo.Parametri("onlyeasy"))
                    End If

                    If Not FiltroValoriEasy Then
                        Dim ElencoChiavi As New List(Of String)(Sistema.ListaUtenti.Keys)
                        ElencoChiavi.Sort()
                        For Each k As String In ElencoChiavi
                            REditBox.Items.Add(Sistema.ListaUtenti(k))
                        Next
                    Else
                        Dim ElencoChiavi As New List(Of String)(Sistema.ListaUtentiEasy.Keys)
                        ElencoChiavi.Sort()
                        For Each k As String In ElencoChiavi
                            REditBox.Items.Add(Sistema.ListaUtentiEasy(k))
                        Next
                    End If

                ' Checked lists need Parametri: without it the column is returned with no editor,
                ' and without a glist key the Select is left so the grid's default editor stays.
                ' The list name is the Tag, so columns showing the same list share one checked
                ' combo.
                Case TipoCampo.ElencoCheck

                    If IsNothing(Campo.Parametri) Then Return Colonna
                    If Not Campo.Parametri.ContainsKey("glist") Then Exit Select

                    Dim ne As String = Campo.Parametri("glist")

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemCheckedComboBoxEdit Then
                            Dim REdit As RepositoryItemCheckedComboBoxEdit = edit
                            If REdit.Tag = ne Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    ' A column that reuses an existing checked combo leaves here, before
                    ' ElencoCampiDaTradurre is touched, so no map is created for its FieldName.
                    If esite Then Exit Select


                    Dim REditBox As New RepositoryItemCheckedComboBoxEdit
                    REditBox.Tag = ne

                    If Editabile Then

                        Dim btn As New EditorButton
                        btn.Kind = ButtonPredefines.Ellipsis
                        REditBox.Buttons.Add(btn)

                    End If

                    REditBox.TextEditStyle = TextEditStyles.DisableTextEditor

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                    If Not IsNothing(ControlloTabella) Then


                        If Not IsNothing(ControlloTabella) Then

                            If Not ControlloTabella.ElencoCampiDaTradurre.ContainsKey(Colonna.FieldName) Then
                                ControlloTabella.ElencoCampiDaTradurre.Add(Colonna.FieldName, New Dictionary(Of String, CValoriElenco))
                            End If

                        End If

                        AddHandler REditBox.DoubleClick, AddressOf ApriElenco
                        AddHandler REditBox.EditValueChanged, AddressOf ControlloTabella.CambioValoreRepository
                        AddHandler REditBox.ButtonPressed, AddressOf ControlloTabella.BottoneElenco
                    End If

                    Colonna.ColumnEdit = REditBox

                    ' Each list row becomes a CValoriElenco with the raw v as Valore and its
                    ' NT.TRD result as Descrizione. The column's map in ElencoCampiDaTradurre is
                    ' keyed by Descrizione and keeps only the first item per description, so two
                    ' values that translate to the same text leave just the first in the map,
                    ' though both are added to the combo.
                    Dim Valori As List(Of Dictionary(Of String, Object)) = DB.RecuperaElenco(Campo.Parametri("glist"), NT.Sistema, errore)

                    With Valori

                        For Each r As Dictionary(Of String, Object) In Valori

                            Dim vale As New CValoriElenco With {.Valore = r("v").ToString, .Descrizione = NT.TRD(r("v").ToString)}
                            REditBox.Items.Add(vale)

                            If Not IsNothing(ControlloTabella) Then
                                If Not ControlloTabella.ElencoCampiDaTradurre(Colonna.FieldName).ContainsKey(vale.Descrizione) Then
                                    ControlloTabella.ElencoCampiDaTradurre(Colonna.FieldName).Add(vale.Descrizione, vale)
                                End If
                            End If

                        Next

                    End With

                ' Single-choice list, following the same rules as the checked list: a
                ' RepositoryItemComboBox tagged with the glist name, an extra Ellipsis button for
                ' editable columns, and description-keyed entries in ElencoCampiDaTradurre only
                ' when this call creates the editor.
                Case TipoCampo.Elenco

                    If IsNothing(Campo.Parametri) Then Return Colonna
                    If Not Campo.Parametri.ContainsKey("glist") Then Exit Select

                    Dim ne As String = Campo.Parametri("glist")

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemComboBox Then
                            Dim REdit As RepositoryItemComboBox = edit
                            If REdit.Tag = ne Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    If esite Then Exit Select


                    Dim REditBox As New RepositoryItemComboBox
                    REditBox.Tag = ne

                    If Editabile Then
                        Dim btn As New EditorButton
                        btn.Kind = ButtonPredefines.Ellipsis
                        REditBox.Buttons.Add(btn)
                    End If


                    REditBox.TextEditStyle = TextEditStyles.DisableTextEditor

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                    If Not IsNothing(ControlloTabella) Then

                        If Not IsNothing(ControlloTabella) Then

                            If Not ControlloTabella.ElencoCampiDaTradurre.ContainsKey(Colonna.FieldName) Then
                                ControlloTabella.ElencoCampiDaTradurre.Add(Colonna.FieldName, New Dictionary(Of String, CValoriElenco))
                            End If

                        End If

                        AddHandler REditBox.DoubleClick, AddressOf ApriElenco
                        AddHandler REditBox.EditValueChanged, AddressOf ControlloTabella.CambioValoreRepository
                        AddHandler REditBox.ButtonPressed, AddressOf ControlloTabella.BottoneElenco
                    End If

                    Colonna.ColumnEdit = REditBox

                    Dim Valori As List(Of Dictionary(Of String, Object)) = DB.RecuperaElenco(Campo.Parametri("glist"), NT.Sistema, errore)

                    With Valori

                        For Each r As Dictionary(Of String, Object) In Valori

                            Dim vale As New CValoriElenco With {.Valore = r("v").ToString, .Descrizione = NT.TRD(r("v").ToString)}
                            REditBox.Items.Add(vale)

                            If Not IsNothing(ControlloTabella) Then

                                If Not ControlloTabella.ElencoCampiDaTradurre(Colonna.FieldName).ContainsKey(vale.Descrizione) Then
                                    ControlloTabella.ElencoCampiDaTradurre(Colonna.FieldName).Add(vale.Descrizione, vale)
                                End If

                            End If

                        Next

                    End With

                ' No Tag is checked: the first RepositoryItemColorEdit found on the grid control
                ' is reused by every colour column. A new one has StoreColorAsInteger on, so the
                ' edit value it writes is an Integer rather than a Color.
                Case TipoCampo.Colore

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemColorEdit Then
                            Dim REdit As RepositoryItemColorEdit = edit
                            Colonna.ColumnEdit = REdit
                            esite = True
                            Exit For
                        End If
                    Next

                    If esite Then Exit Select

                    Dim REditBox As New RepositoryItemColorEdit
                    REditBox.StoreColorAsInteger = True

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                    If Not IsNothing(ControlloTabella) Then
                        AddHandler REditBox.DoubleClick, AddressOf ApriColore
                        AddHandler REditBox.EditValueChanged, AddressOf ControlloTabella.CambioValoreRepository
                    End If

                    Colonna.ColumnEdit = REditBox

                ' Check columns centre their header and reuse the first RepositoryItemCheckEdit on
                ' the grid control, whatever its settings. A new one stores 1 for checked and 0
                ' for unchecked, and shows a Nothing value as unchecked instead of the
                ' indeterminate state. CheckStateChanged is routed to
                ' ControlloTabella.CambioValoreCheck in addition to EditValueChanged.
                Case TipoCampo.Check

                    Colonna.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemCheckEdit Then
                            Dim REdit As RepositoryItemCheckEdit = edit
                            Colonna.ColumnEdit = REdit
                            esite = True
                            Exit For
                        End If
                    Next

                    If esite Then Exit Select

                    Dim REditBox As New RepositoryItemCheckEdit
                    REditBox.NullStyle = StyleIndeterminate.Unchecked
                    REditBox.ValueChecked = 1
                    REditBox.ValueUnchecked = 0

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                    If Not IsNothing(ControlloTabella) Then
                        AddHandler REditBox.DoubleClick, AddressOf ApriCheck
                        AddHandler REditBox.EditValueChanged, AddressOf ControlloTabella.CambioValoreRepository
                        AddHandler REditBox.CheckStateChanged, AddressOf ControlloTabella.CambioValoreCheck
                    End If

                    Colonna.ColumnEdit = REditBox

                ' Offers every field of the table from Sistema.ElencoTipoCampi as [name], plus
                ' derived names: gguid_ for sub-table and tree fields, dat_ for document states,
                ' file_ for files, and dat_, lat_, lng_ for positions. A PosizioneGeografica field
                ' luogo adds [luogo], [dat_luogo], [lat_luogo], [lng_luogo]. The Tag includes the
                ' lowercase table name, so each table gets its own combo per grid control.
                Case TipoCampo.ElencoCampiTotali

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemComboBox Then
                            Dim REdit As RepositoryItemComboBox = edit
                            If REdit.Tag = "##elencocampitotali" & Campo.NomeTabella & "##" Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    If esite Then Exit Select

                    Dim REditBox As New RepositoryItemComboBox

                    REditBox.Tag = "##elencocampitotali" & Campo.NomeTabella & "##"
                    REditBox.TextEditStyle = TextEditStyles.DisableTextEditor

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                    If Not IsNothing(ControlloTabella) Then
                        AddHandler REditBox.DoubleClick, AddressOf ApriElencoCampiTotali
                        AddHandler REditBox.EditValueChanged, AddressOf ControlloTabella.CambioValoreRepository
                    End If

                    Colonna.ColumnEdit = REditBox

                    Dim Elenco As Dictionary(Of String, TipoCampo) = Sistema.ElencoTipoCampi(Campo.NomeTabella)


                    For Each Campocp As String In Elenco.Keys
                        REditBox.Items.Add("[" & Campocp & "]")

                        If Elenco.Item(Campocp) = TipoCampo.SottoTabella Or Elenco.Item(Campocp) = TipoCampo.Albero Then REditBox.Items.Add("[gguid_" & Campocp & "]")

                        If Elenco.Item(Campocp) = TipoCampo.StatoDocumento Then REditBox.Items.Add("[dat_" & Campocp & "]")

                        If Elenco.Item(Campocp) = TipoCampo.File Then REditBox.Items.Add("[file_" & Campocp & "]")

                        If Elenco.Item(Campocp) = TipoCampo.PosizioneGeografica Then
                            REditBox.Items.Add("[dat_" & Campocp & "]")
                            REditBox.Items.Add("[lat_" & Campocp & "]")
                            REditBox.Items.Add("[lng_" & Campocp & "]")
                        End If

                    Next

                ' Like the total-field list, but it skips Separatore and Pulsante fields, adds
                ' gguid_ only for sub-tables, and gives positions their lat_, lng_, dat_ entries
                ' in that order. No handlers are attached to this combo.
                Case TipoCampo.ElencoCampi

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemComboBox Then
                            Dim REdit As RepositoryItemComboBox = edit
                            If REdit.Tag = "##elencocampi" & Campo.NomeTabella & "##" Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    If esite Then Exit Select

                    Dim REditBox As New RepositoryItemComboBox

                    REditBox.Tag = "##elencocampi" & Campo.NomeTabella & "##"
                    REditBox.TextEditStyle = TextEditStyles.DisableTextEditor

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                    Colonna.ColumnEdit = REditBox

                    Dim Elenco As Dictionary(Of String, TipoCampo) = Sistema.ElencoTipoCampi(Campo.NomeTabella)


                    For Each Campocp As String In Elenco.Keys

                        Dim Agg As Boolean = True

                        If Elenco.Item(Campocp) = TipoCampo.Separatore Then Agg = False
                        If Elenco.Item(Campocp) = TipoCampo.Pulsante Then Agg = False

                        If Agg Then

                            REditBox.Items.Add("[" & Campocp & "]")

                            If Elenco.Item(Campocp) = TipoCampo.SottoTabella Then REditBox.Items.Add("[gguid_" & Campocp & "]")

                            If Elenco.Item(Campocp) = TipoCampo.File Then REditBox.Items.Add("[file_" & Campocp & "]")

                            If Elenco.Item(Campocp) = TipoCampo.StatoDocumento Then REditBox.Items.Add("[dat_" & Campocp & "]")

                            If Elenco.Item(Campocp) = TipoCampo.PosizioneGeografica Then
                                REditBox.Items.Add("[lat_" & Campocp & "]")
                                REditBox.Items.Add("[lng_" & Campocp & "]")
                                REditBox.Items.Add("[dat_" & Campocp & "]")
                            End If

                        End If

                    Next

                ' Lists only fields typed NumeroIntero, NumeroVirgola, Valuta or Percentuale, each
                ' as [name] with no derived names; NumeroInteroBIG fields are not included by this
                ' test.
                Case TipoCampo.ElencoCampiNumero

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemComboBox Then
                            Dim REdit As RepositoryItemComboBox = edit
                            If REdit.Tag = "##elencocampin" & Campo.NomeTabella & "##" Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    If esite Then Exit Select

                    Dim REditBox As New RepositoryItemComboBox

                    REditBox.Tag = "##elencocampin" & Campo.NomeTabella & "##"
                    REditBox.TextEditStyle = TextEditStyles.DisableTextEditor

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                    Colonna.ColumnEdit = REditBox

                    Dim Elenco As Dictionary(Of String, TipoCampo) = Sistema.ElencoTipoCampi(Campo.NomeTabella)

                    For Each Campocp As String In Elenco.Keys
                        If Elenco.Item(Campocp) = TipoCampo.NumeroIntero Or Elenco.Item(Campocp) = TipoCampo.NumeroVirgola Or Elenco.Item(Campocp) = TipoCampo.Valuta Or Elenco.Item(Campocp) = TipoCampo.Percentuale Then
                            REditBox.Items.Add("[" & Campocp & "]")
                        End If
                    Next

                ' Checked multi-select over the table's fields: every field as [name], gguid_ for
                ' sub-tables, and dat_ for image, file, signature and state fields. Separatore and
                ' Pulsante fields are kept here, unlike in ElencoCampi.
                Case TipoCampo.ElencoCampiCheck

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemCheckedComboBoxEdit Then
                            Dim REdit As RepositoryItemCheckedComboBoxEdit = edit
                            If REdit.Tag = "##elencocampic" & Campo.NomeTabella & "##" Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    If esite Then Exit Select


                    Dim REditBox As New RepositoryItemCheckedComboBoxEdit
                    REditBox.Tag = "##elencocampic" & Campo.NomeTabella & "##"

                    REditBox.TextEditStyle = TextEditStyles.DisableTextEditor

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                    Colonna.ColumnEdit = REditBox

                    Dim Elenco As Dictionary(Of String, TipoCampo) = Sistema.ElencoTipoCampi(Campo.NomeTabella)


                    For Each Campocp As String In Elenco.Keys

                        REditBox.Items.Add("[" & Campocp & "]")

                        If Elenco.Item(Campocp) = TipoCampo.SottoTabella Then REditBox.Items.Add("[gguid_" & Campocp & "]")

                        If Elenco.Item(Campocp) = TipoCampo.Immagine Or
                            Elenco.Item(Campocp) = TipoCampo.File Or
                            Elenco.Item(Campocp) = TipoCampo.Firma Or
                            Elenco.Item(Campocp) = TipoCampo.StatoDocumento Then REditBox.Items.Add("[dat_" & Campocp & "]")

                    Next

                ' The first item is an empty string, so the choice can be cleared. A name from the
                ' Sistema.ElencoTabelle keys is skipped when its first three characters,
                ' lowercased, are so_ or lo_, or when it is exactly info; SO_Ordini is therefore
                ' skipped. When NT.SuperU is True every name is listed. The dictionary's Double
                ' values are not used.
                Case TipoCampo.ElencoTabelle

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemComboBox Then
                            Dim REdit As RepositoryItemComboBox = edit
                            If REdit.Tag = "##elencotabelle##" Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    If esite Then Exit Select

                    Dim REditBox As New RepositoryItemComboBox

                    REditBox.Tag = "##elencotabelle##"
                    REditBox.TextEditStyle = TextEditStyles.DisableTextEditor

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                    If Not IsNothing(ControlloTabella) Then
                        AddHandler REditBox.DoubleClick, AddressOf ApriElencoTabelle
                        AddHandler REditBox.EditValueChanged, AddressOf ControlloTabella.CambioValoreRepository
                    End If

                    Colonna.ColumnEdit = REditBox

                    Dim Elenco As Dictionary(Of String, Double) = Sistema.ElencoTabelle

                    REditBox.Items.Add("")

                    Dim aggiungitabella As Boolean = False

                    For Each Campotb As String In Elenco.Keys

                        aggiungitabella = True

                        If LCase(Mid(Campotb, 1, 3)) = "so_" Or LCase(Mid(Campotb, 1, 3)) = "lo_" Then aggiungitabella = False
                        If Campotb = "info" Then aggiungitabella = False

                        If NT.SuperU Then aggiungitabella = True

                        If aggiungitabella Then REditBox.Items.Add(Campotb)

                    Next

                ' Items are the first element of each row of GiorniSettimana, added as is without
                ' NT.TRD; the combo is shared under ##giornisettiman##.
                Case TipoCampo.ElencoGiorniSettimana

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemComboBox Then
                            Dim REdit As RepositoryItemComboBox = edit
                            If REdit.Tag = "##giornisettiman##" Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    If esite Then Exit Select

                    Dim REditBox As New RepositoryItemComboBox
                    REditBox.Tag = "##giornisettiman##"
                    REditBox.TextEditStyle = TextEditStyles.DisableTextEditor

                    If Not IsNothing(ControlloTabella) Then
                        AddHandler REditBox.DoubleClick, AddressOf ApriElencogiorniSettimana
                        AddHandler REditBox.EditValueChanged, AddressOf ControlloTabella.CambioValoreRepository
                    End If

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)
                    Colonna.ColumnEdit = REditBox

                    For Each dt() As Object In GiorniSettimana
                        REditBox.Items.Add(dt(0))
                    Next

                ' Icon types draw their pictures from FM.ElencoIcone, not from the swatch list.
                ' Each TipiIconeMenu key is a number in text form that Val turns into the
                ' ImageIndex, so key 12 shows icon 12 and a non-numeric key gives 0. Element 0 of
                ' the entry is the stored value, and its NT.TRD result is the description.
                Case TipoCampo.ElencoTipiIconeMenu

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemImageComboBox Then
                            Dim REdit As RepositoryItemImageComboBox = edit
                            If REdit.Tag = "##tipiiconemenu##" Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    If esite Then Exit Select


                    Dim REditBox As New RepositoryItemImageComboBox
                    REditBox.Tag = "##tipiiconemenu##"

                    REditBox.TextEditStyle = TextEditStyles.DisableTextEditor

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)
                    Colonna.ColumnEdit = REditBox

                    REditBox.LargeImages = FM.ElencoIcone
                    REditBox.SmallImages = FM.ElencoIcone

                    Using MnuD As IEnumerator(Of String) = TipiIconeMenu.Keys.GetEnumerator()
                        While MnuD.MoveNext()

                            Dim nztd As String = MnuD.Current

                            Dim x As New DevExpress.XtraEditors.Controls.ImageComboBoxItem()
                            x.Description = NT.TRD(TipiIconeMenu(nztd)(0))
                            x.Value = TipiIconeMenu(nztd)(0)
                            x.ImageIndex = Val(nztd)

                            REditBox.Items.Add(x)

                        End While
                    End Using

                ' As for weekdays, each row of TipiTabelle contributes its first element,
                ' untranslated, to a combo shared under ##tipitabelle##.
                Case TipoCampo.ElencoTipiTabelle

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemComboBox Then
                            Dim REdit As RepositoryItemComboBox = edit
                            If REdit.Tag = "##tipitabelle##" Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    If esite Then Exit Select

                    Dim REditBox As New RepositoryItemComboBox

                    REditBox.Tag = "##tipitabelle##"
                    REditBox.TextEditStyle = TextEditStyles.DisableTextEditor

                    If Not IsNothing(ControlloTabella) Then
                        AddHandler REditBox.DoubleClick, AddressOf ApriElencoTipiTabelle
                        AddHandler REditBox.EditValueChanged, AddressOf ControlloTabella.CambioValoreRepository
                    End If

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)
                    Colonna.ColumnEdit = REditBox

                    For Each tt() As Object In TipiTabelle
                        REditBox.Items.Add(tt(0))
                    Next

                ' Report types follow the same pattern, taking element 0 of each TipiReport row.
                Case TipoCampo.ElencoTipiReport

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemComboBox Then
                            Dim REdit As RepositoryItemComboBox = edit
                            If REdit.Tag = "##tipireport##" Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    If esite Then Exit Select

                    Dim REditBox As New RepositoryItemComboBox

                    REditBox.Tag = "##tipireport##"
                    REditBox.TextEditStyle = TextEditStyles.DisableTextEditor

                    If Not IsNothing(ControlloTabella) Then
                        AddHandler REditBox.DoubleClick, AddressOf ApriElencoTipiReport
                        AddHandler REditBox.EditValueChanged, AddressOf ControlloTabella.CambioValoreRepository
                    End If

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)
                    Colonna.ColumnEdit = REditBox

                    For Each tt() As Object In TipiReport
                        REditBox.Items.Add(tt(0))
                    Next

                ' Module types follow the same pattern, taking element 0 of each TipiModuli row.
                Case TipoCampo.ElencoTipiModulo

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemComboBox Then
                            Dim REdit As RepositoryItemComboBox = edit
                            If REdit.Tag = "##tipimodulo##" Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    If esite Then Exit Select

                    Dim REditBox As New RepositoryItemComboBox

                    REditBox.Tag = "##tipimodulo##"
                    REditBox.TextEditStyle = TextEditStyles.DisableTextEditor

                    If Not IsNothing(ControlloTabella) Then
                        AddHandler REditBox.DoubleClick, AddressOf ApriElencoTipiModulo
                        AddHandler REditBox.EditValueChanged, AddressOf ControlloTabella.CambioValoreRepository
                    End If

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)
                    Colonna.ColumnEdit = REditBox

                    For Each TM() As Object In TipiModuli
                        REditBox.Items.Add(TM(0))
                    Next

                ' Items are the NomeCategoria of each DatCategoriaBitWise in
                ' Sistema.CategorieUtenti, added before the editor is registered; only the names
                ' go into the checked combo.
                Case TipoCampo.CategorieUtenti

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemCheckedComboBoxEdit Then
                            Dim REdit As RepositoryItemCheckedComboBoxEdit = edit
                            If REdit.Tag = "##categorieutenti##" Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    If esite Then Exit Select

                    Dim REditBox As New RepositoryItemCheckedComboBoxEdit

                    REditBox.Tag = "##categorieutenti##"

                    For Each cn As DatCategoriaBitWise In Sistema.CategorieUtenti
                        REditBox.Items.Add(cn.NomeCategoria)
                    Next

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                    If Not IsNothing(ControlloTabella) Then
                        AddHandler REditBox.DoubleClick, AddressOf ApriCategorieUtente
                        AddHandler REditBox.EditValueChanged, AddressOf ControlloTabella.CambioValoreRepository
                    End If

                    Colonna.ColumnEdit = REditBox

                ' Same shape as the user categories, with names from CategorieSO and Tag
                ' ##categorieclientos##; the local esistero plays the role of esite.
                Case TipoCampo.CategorieClientOS

                    Dim esistero As Boolean = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemCheckedComboBoxEdit Then
                            Dim REdit As RepositoryItemCheckedComboBoxEdit = edit
                            If REdit.Tag = "##categorieclientos##" Then
                                Colonna.ColumnEdit = REdit
                                esistero = True
                                Exit For
                            End If
                        End If
                    Next

                    If esistero Then Exit Select

                    Dim REditBox As New RepositoryItemCheckedComboBoxEdit
                    REditBox.Tag = "##categorieclientos##"

                    For Each cn As DatCategoriaBitWise In CategorieSO
                        REditBox.Items.Add(cn.NomeCategoria)
                    Next

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                    If Not IsNothing(ControlloTabella) Then
                        AddHandler REditBox.DoubleClick, AddressOf ApriCategorieClientOS
                        AddHandler REditBox.EditValueChanged, AddressOf ControlloTabella.CambioValoreRepository
                    End If

                    Colonna.ColumnEdit = REditBox

                ' Same shape again, with names from CategorieClient under Tag ##categorieclient##.
                Case TipoCampo.CategorieClient

                    Dim esistero As Boolean = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemCheckedComboBoxEdit Then
                            Dim REdit As RepositoryItemCheckedComboBoxEdit = edit
                            If REdit.Tag = "##categorieclient##" Then
                                Colonna.ColumnEdit = REdit
                                esistero = True
                                Exit For
                            End If
                        End If
                    Next

                    If esistero Then Exit Select

                    Dim REditBox As New RepositoryItemCheckedComboBoxEdit
                    REditBox.Tag = "##categorieclient##"

                    For Each cn As DatCategoriaBitWise In CategorieClient
                        REditBox.Items.Add(cn.NomeCategoria)
                    Next

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                    If Not IsNothing(ControlloTabella) Then
                        AddHandler REditBox.DoubleClick, AddressOf ApriCategorieClient
                        AddHandler REditBox.EditValueChanged, AddressOf ControlloTabella.CambioValoreRepository
                    End If

                    Colonna.ColumnEdit = REditBox

                ' Whole numbers use a spin editor limited to -32768 to 32767, the signed 16-bit
                ' range, with IsFloatValue off so no decimals are accepted; it is shared under
                ' ##numerointero##.
                Case TipoCampo.NumeroIntero

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemSpinEdit Then
                            Dim REdit As RepositoryItemSpinEdit = edit
                            If REdit.Tag = "##numerointero##" Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    If esite Then Exit Select

                    Dim REditBox As New RepositoryItemSpinEdit

                    REditBox.Tag = "##numerointero##"
                    REditBox.IsFloatValue = False
                    REditBox.MinValue = -32768
                    REditBox.MaxValue = 32767

                    If Not IsNothing(ControlloTabella) Then
                        AddHandler REditBox.DoubleClick, AddressOf ApriNumeroInt
                    End If

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                    Colonna.ColumnEdit = REditBox


                ' The BIG variant uses a separate spin editor, tag ##numerointerob##, limited to 0
                ' to 65535, the unsigned 16-bit range, so negative values are refused.
                Case TipoCampo.NumeroInteroBIG

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemSpinEdit Then
                            Dim REdit As RepositoryItemSpinEdit = edit
                            If REdit.Tag = "##numerointerob##" Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    If esite Then Exit Select

                    Dim REditBox As New RepositoryItemSpinEdit

                    REditBox.Tag = "##numerointerob##"
                    REditBox.IsFloatValue = False
                    REditBox.MinValue = 0
                    REditBox.MaxValue = 65535

                    If Not IsNothing(ControlloTabella) Then
                        AddHandler REditBox.DoubleClick, AddressOf ApriNumeroIntB
                    End If

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                    Colonna.ColumnEdit = REditBox

                ' With Parametri ND the mask is P followed by ND and the precision is ND, so ND 1
                ' gives P1. Without ND the mask is P0 while the precision stays 2. The mask text
                ' is part of the Tag (##P1##), so percentage columns share an editor only when
                ' their masks match. Parametri must not be Nothing here.
                Case TipoCampo.Percentuale

                    Dim masc As String = "P"
                    Dim nd As Integer = 2

                    If Campo.Parametri.ContainsKey("ND") Then
                        nd = Campo.Parametri("ND")
                        masc = "P" & Campo.Parametri("ND").ToString
                    Else
                        masc = "P0"
                    End If

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemCalcEdit Then
                            Dim REdit As RepositoryItemCalcEdit = edit
                            ' Every CalcEdit met during the search has its mouse wheel turned off,
                            ' matching or not, so this loop also changes editors created earlier
                            ' for other numeric columns on the grid control.
                            REdit.AllowMouseWheel = False

                            If REdit.Tag = "##" & masc & "##" Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    If esite Then Exit Select


                    Dim REditBox As New RepositoryItemCalcEdit
                    REditBox.Tag = "##" & masc & "##"
                    REditBox.AllowMouseWheel = False
                    REditBox.Mask.MaskType = MaskType.Numeric
                    REditBox.Mask.EditMask = masc
                    ' UseMaskAsDisplayFormat makes cells show the masked text outside editing as
                    ' well, so no separate column DisplayFormat is set for percentages.
                    REditBox.Mask.UseMaskAsDisplayFormat = True
                    REditBox.Precision = nd

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                    If Not IsNothing(ControlloTabella) Then
                        AddHandler REditBox.DoubleClick, AddressOf ApriPercentuale
                    End If

                    Colonna.ColumnEdit = REditBox

                ' Decimal numbers use an n mask, n2 unless ND is given. The n, P and c prefixes
                ' keep decimal, percentage and currency editors apart in the shared ##mask## Tag
                ' space: ##n2## and ##c2## are different editors.
                Case TipoCampo.NumeroVirgola

                    Dim masc As String = "n2"
                    Dim nd As Integer = 2
                    If Campo.Parametri.ContainsKey("ND") Then
                        masc = "n" & Campo.Parametri("ND").ToString
                        nd = Campo.Parametri("ND")
                    End If

                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemCalcEdit Then
                            Dim REdit As RepositoryItemCalcEdit = edit
                            REdit.AllowMouseWheel = False
                            If REdit.Tag = "##" & masc & "##" Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    If esite Then Exit Select

                    Dim REditBox As New RepositoryItemCalcEdit
                    REditBox.Tag = "##" & masc & "##"
                    REditBox.AllowMouseWheel = False
                    REditBox.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
                    REditBox.Mask.EditMask = masc
                    REditBox.Mask.UseMaskAsDisplayFormat = True
                    REditBox.Precision = nd

                    VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                    If Not IsNothing(ControlloTabella) Then
                        AddHandler REditBox.DoubleClick, AddressOf ApriNumeroDec
                    End If

                    Colonna.ColumnEdit = REditBox

                ' Currency editors are shared by the ##c<ND>## Tag and get no edit mask, only the
                ' precision. The culture defaults to it-IT unless Parametri CU1 names another.
                Case TipoCampo.Valuta

                    Dim masc As String = "c2"
                    Dim nd As Integer = 2

                    If Campo.Parametri.ContainsKey("ND") Then
                        masc = "c" & Campo.Parametri("ND").ToString
                        nd = Campo.Parametri("ND")
                    End If


                    Dim cultu As String = "it-IT"

                    If Campo.Parametri.ContainsKey("CU1") Then
                        cultu = Campo.Parametri("CU1")
                    End If


                    esite = False

                    For Each edit As Object In VistaGriglia.GridControl.RepositoryItems
                        If TypeOf edit Is RepositoryItemCalcEdit Then
                            Dim REdit As RepositoryItemCalcEdit = edit
                            REdit.AllowMouseWheel = False
                            If REdit.Tag = "##" & masc & "##" Then
                                Colonna.ColumnEdit = REdit
                                esite = True
                                Exit For
                            End If
                        End If
                    Next

                    If Not esite Then

                        Dim REditBox As New RepositoryItemCalcEdit
                        REditBox.Tag = "##" & masc & "##"
                        REditBox.AllowMouseWheel = False
                        REditBox.Precision = nd

                        VistaGriglia.GridControl.RepositoryItems.Add(REditBox)

                        If Not IsNothing(ControlloTabella) Then
                            AddHandler REditBox.DoubleClick, AddressOf ApriValuta
                        End If

                        Colonna.ColumnEdit = REditBox
                    End If

                    ' The currency look comes from the column's DisplayFormat, set after the If so
                    ' it also applies to columns that reuse an editor; two currency columns with
                    ' the same ND but different cultures thus share one editor yet format
                    ' differently. With c2 and CU1 en-US, 1234.5 shows as $1,234.50. An unknown
                    ' culture name makes the CultureInfo constructor throw, ending in the Catch.
                    Colonna.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
                    Colonna.DisplayFormat.Format = New Globalization.CultureInfo(cultu)
                    Colonna.DisplayFormat.FormatString = masc

                Case TipoCampo.ContatoreGlobale
                    ' non faccio nulla, serve solo per evitare la stampa del messaggio

                Case Else
                    ' Any TipoCampo without a case here sets a message naming the type and returns
                    ' Nothing; CodiceErrore is not set on this path, and the column added above
                    ' stays in the view.
                    errore.MessaggioErrore = "Tipo campo " & Campo.TipoCampo.ToString & " non gestito (AggiungiColonnaGriglia)"
                    Return Nothing
            End Select

            ' Reached by every case that completes or leaves through Exit Select; ColumnEdit is
            ' either set or, on the early Exit Select paths, left empty so the grid's default
            ' editor applies.
            Return Colonna

        Catch ex As Exception
            ' Exceptions are folded into errore with code E026 and the exception text; the caller
            ' sees Nothing and must read errore for the cause.
            errore.CodiceErrore = "E026"
            errore.MessaggioErrore = ex.Message
            Return Nothing

        End Try

    End Function

End Class
