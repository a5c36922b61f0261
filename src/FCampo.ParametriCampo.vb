' Builds the field-parameter section of a DevExpress vertical grid for whichever field type is
' being edited. Assigning TipoCampoAttuale stores the type, shows that type's default width text
' in row5, empties category1 and the ParametriCampo list, then appends one EditorRow per parameter
' the type supports. Each row gets a Tag string and, for most, an editor that is either found in
' VGridControl2's repository or created and registered there. Several combo lists are filled from
' system tables, and Alberi, Contatori and Elenchi keep name/id pairs alongside the combo items.
' Saved values come from _Campo's Parametri and Stile, so _Campo must be assigned before the type
' is set, and rows sit in ParametriCampo in the order they were added.
Imports DevExpress.XtraVerticalGrid.Rows
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Controls

Partial Friend Class FCampo
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Reading returns only the stored type. Writing it throws away every parameter row and
    ''' rebuilds the whole section, even when the same type is assigned again, so any values typed
    ''' into the old rows are lost unless read out beforehand.
    ''' </summary>
    Public Property TipoCampoAttuale As CDati.TipoCampo
        Get
            Return _TipoCampoAttuale
        End Get
        Set(value As CDati.TipoCampo)
            ' The backing field is written before any row is built, because both Select blocks and
            ' the If blocks further down branch on it.
            _TipoCampoAttuale = value

            Dim TipoDefAttuale As CDati.CCampo.TipLarghezza
            ' The data layer decides the default width category for the type; it is only shown
            ' here as translated text in row5.
            TipoDefAttuale = MMain.DB.LarghezzaDefaultCampo(_TipoCampoAttuale)
            ' The four tests cover the Totale, Mezzo, Quarto and Ottavo widths. A width outside
            ' these four leaves row5 with whatever text it held before.
            If TipoDefAttuale = CDati.CCampo.TipLarghezza.Totale Then row5.Properties.Value = MMain.NT.TR("FULL")
            If TipoDefAttuale = CDati.CCampo.TipLarghezza.Mezzo Then row5.Properties.Value = MMain.NT.TR("HALF")
            If TipoDefAttuale = CDati.CCampo.TipLarghezza.Quarto Then row5.Properties.Value = MMain.NT.TR("AQUARTER")
            If TipoDefAttuale = CDati.CCampo.TipLarghezza.Ottavo Then row5.Properties.Value = MMain.NT.TR("ONEEIGHTH")


            'Ripulisco categoria
            Dim RigaDaCancellare As DevExpress.XtraVerticalGrid.Rows.EditorRow
            ' One flag is shared by every editor lookup below. It is reset to False before each
            ' search and turned True only when a matching editor is attached to the row being
            ' built.
            Dim Presente As Boolean


            ' Each row recorded in ParametriCampo is first detached from category1, one by one.
            For Each RigaDaCancellare In ParametriCampo
                category1.ChildRows.Remove(RigaDaCancellare)
            Next

            ' Clearing category1 as well also drops rows that were never put in ParametriCampo,
            ' such as the empty helper category row added for text fields. The section therefore
            ' always starts empty.
            category1.ChildRows.Clear()
            ' The list is emptied so that it ends up holding only the rows of the new type, in
            ' insertion order.
            ParametriCampo.Clear()
            Dim Riga As EditorRow
            Presente = False
            ' The first Select adds the rows specific to each type. Types with no Case here add
            ' nothing at this point but can still get rows from the second Select and the If
            ' blocks that follow.
            Select Case _TipoCampoAttuale
                ' Button fields get two rows: an icon picker and a link that opens the button
                ' parameter settings.
                Case CDati.TipoCampo.Pulsante
                    Riga = New EditorRow
                    Riga.Properties.Caption = MMain.NT.TR("IMAGE")
                    Riga.Height = 25
                    ' Code elsewhere can tell the rows apart by their Tag strings. A row's Tag,
                    ' not its caption, names the parameter it carries.
                    Riga.Tag = "immagine"

                    Presente = False
                    ' Before a new editor is created, the repository is searched for an image
                    ' combo with this tag. If one is found it is attached and the search stops.
                    For Each EditTrovato In VGridControl2.RepositoryItems
                        If TypeOf EditTrovato Is RepositoryItemImageComboBox Then
                            Dim PtrEdit As RepositoryItemImageComboBox = TryCast(EditTrovato, RepositoryItemImageComboBox)
                            If PtrEdit.Tag = "##tipiiconemenu##" Then
                                Riga.Properties.RowEdit = PtrEdit
                                Presente = True
                                Exit For
                            End If
                        End If
                    Next

                    ' Only when no editor was found is one built. It is registered in the grid's
                    ' repository before it is given to the row.
                    If Presente = False Then
                        Dim RepC2 As New RepositoryItemImageComboBox
                        RepC2.Tag = "##tipiiconemenu##"
                        ' DisableTextEditor stops free typing, so only the listed items can be
                        ' picked.
                        RepC2.TextEditStyle = TextEditStyles.DisableTextEditor
                        VGridControl2.RepositoryItems.Add(RepC2)
                        Riga.Properties.RowEdit = RepC2

                        ' The same icon list serves the large and small images, so each item's
                        ' ImageIndex points into one shared collection.
                        RepC2.LargeImages = MMain.FM.ElencoIcone
                        RepC2.SmallImages = MMain.FM.ElencoIcone
                        ' The keys are copied into a list first, and the loop walks that snapshot
                        ' instead of the live dictionary.
                        Dim Chiavi As List(Of String) = New List(Of String)(MMain.DB.TipiIconeMenu.Keys)
                        For Each Chiave In Chiavi
                            Dim Item As ImageComboBoxItem
                            Item = New ImageComboBoxItem
                            ' Each entry is indexed by position, and its first element is used
                            ' both as the shown text and as the value stored in the row.
                            Item.Description = MMain.DB.TipiIconeMenu(Chiave)(0)
                            Item.Value = MMain.DB.TipiIconeMenu(Chiave)(0)
                            ' Val reads the leading numeric part of the key, so the key "12" gives
                            ' image index 12. A key with no leading digits gives index 0.
                            Item.ImageIndex = Val(Chiave)
                            RepC2.Items.Add(Item)
                        Next
                    End If


                    ' Every row follows the same pattern: it goes into the grid's category first
                    ' and is then recorded in ParametriCampo, which the next rebuild uses to
                    ' detach it.
                    category1.ChildRows.Add(Riga)
                    ParametriCampo.Add(Riga)


                    ' The second button row has no editable value. It is a link whose click opens
                    ' the parameter dialog.
                    Riga = New EditorRow
                    Riga.Properties.Caption = MMain.NT.TR("PARAMETER")
                    Riga.Height = 25
                    Riga.Tag = "parametripulsante"


                    Presente = False
                    For Each EditTrovato In VGridControl2.RepositoryItems
                        If TypeOf EditTrovato Is RepositoryItemHyperLinkEdit Then
                            Dim PtrEdit As RepositoryItemHyperLinkEdit = TryCast(EditTrovato, RepositoryItemHyperLinkEdit)
                            If PtrEdit.Tag = "##parampulsante##" Then
                                Riga.Properties.RowEdit = PtrEdit
                                Presente = True
                                Exit For
                            End If
                        End If
                    Next

                    ' The click handler is attached only when a new hyperlink editor is created
                    ' here. An editor found by the lookup is used as it is, with no handler added
                    ' again.
                    If Presente = False Then
                        Dim RepC3 As New RepositoryItemHyperLinkEdit
                        RepC3.Tag = "###parampulsante##"
                        RepC3.TextEditStyle = TextEditStyles.DisableTextEditor
                        AddHandler RepC3.Click, AddressOf PremutoParametriPulsante
                        VGridControl2.RepositoryItems.Add(RepC3)
                        Riga.Properties.RowEdit = RepC3
                    End If

                    ' The row's value is only the translated link text, not a stored parameter.
                    ' The actual button settings are handled by PremutoParametriPulsante.
                    Riga.Properties.Value = MMain.NT.TR("IMPOST")
                    category1.ChildRows.Add(Riga)
                    ParametriCampo.Add(Riga)
                ' Image fields get maximum width and maximum height rows, both integer spin
                ' editors.
                Case CDati.TipoCampo.Immagine
                    Riga = New EditorRow
                    Riga.Properties.Caption = MMain.NT.TR("MAXWIDTH")
                    Riga.Height = 25
                    Riga.Tag = "MAXW"

                    Presente = False
                    For Each EditTrovato In VGridControl2.RepositoryItems
                        If TypeOf EditTrovato Is RepositoryItemSpinEdit Then
                            Dim PtrEdit As RepositoryItemSpinEdit = TryCast(EditTrovato, RepositoryItemSpinEdit)
                            If PtrEdit.Tag = "##larghezzaimmagine##" Then
                                Riga.Properties.RowEdit = PtrEdit
                                Presente = True
                                Exit For
                            End If
                        End If
                    Next

                    ' IsFloatValue False restricts the spinner to whole numbers.
                    If Presente = False Then
                        Dim RepC2 As New RepositoryItemSpinEdit
                        RepC2.Tag = "###larghezzaimmagine##"
                        RepC2.IsFloatValue = False
                        Riga.Properties.RowEdit = RepC2
                    End If

                    ' The width starts at 0 on every rebuild, so no saved Parametri value is read
                    ' back into this row here.
                    Riga.Properties.Value = 0


                    category1.ChildRows.Add(Riga)
                    ParametriCampo.Add(Riga)


                    Riga = New EditorRow
                    Riga.Properties.Caption = MMain.NT.TR("MAXHEIGHT")
                    Riga.Height = 25
                    Riga.Tag = "MAXH"

                    Presente = False
                    For Each EditTrovato In VGridControl2.RepositoryItems
                        If TypeOf EditTrovato Is RepositoryItemSpinEdit Then
                            Dim PtrEdit As RepositoryItemSpinEdit = TryCast(EditTrovato, RepositoryItemSpinEdit)
                            If PtrEdit.Tag = "##altezzaimmagine##" Then
                                Riga.Properties.RowEdit = PtrEdit
                                Presente = True
                                Exit For
                            End If
                        End If
                    Next

                    If Presente = False Then
                        Dim RepC2 As New RepositoryItemSpinEdit
                        RepC2.Tag = "###altezzaimmagine##"
                        RepC2.IsFloatValue = False
                        Riga.Properties.RowEdit = RepC2
                    End If

                    ' The height also starts at 0, just like the width row above.
                    Riga.Properties.Value = 0

                    category1.ChildRows.Add(Riga)
                    ParametriCampo.Add(Riga)
                ' Tree fields get a tree selector and an encryption flag. The selector shows the
                ' tree's name, while the saved parameter holds its id.
                Case CDati.TipoCampo.Albero

                    Riga = New EditorRow
                    Riga.Properties.Caption = MMain.NT.TR("SELECTTREE")
                    Riga.Height = 25
                    Riga.Tag = "albero"
                    Dim IdAlbero As String = ""
                    Dim DescrAlbero As String = ""
                    ' The saved tree id is read from the "TREE" key. If Parametri is Nothing or
                    ' has no such key, the id stays empty and the selector shows nothing.
                    If Not IsNothing(_Campo.Parametri) Then
                        If _Campo.Parametri.ContainsKey("TREE") = True Then
                            IdAlbero = _Campo.Parametri("TREE")
                        End If
                    End If

                    Presente = False
                    For Each EditTrovato In VGridControl2.RepositoryItems
                        If TypeOf EditTrovato Is RepositoryItemComboBox Then
                            Dim PtrEdit As RepositoryItemComboBox = TryCast(EditTrovato, RepositoryItemComboBox)
                            If PtrEdit.Tag = "##elencoalberi##" Then
                                Riga.Properties.RowEdit = PtrEdit
                                Presente = True
                                Exit For
                            End If
                        End If
                    Next

                    ' The tree list is loaded from the database only when the combo itself has to
                    ' be built. A combo found by the lookup keeps the items it was filled with
                    ' earlier.
                    If Presente = False Then
                        ' Alberi is cleared together with building a new combo, so the cached
                        ' pairs match the combo's items one for one.
                        Alberi.Clear()
                        Dim RepC2 As New RepositoryItemComboBox
                        RepC2.TextEditStyle = TextEditStyles.DisableTextEditor
                        RepC2.Tag = "##elencoalberi##"
                        VGridControl2.RepositoryItems.Add(RepC2)
                        Riga.Properties.RowEdit = RepC2

                        Dim DtAlberi As DataTable
                        ' Only root nodes are listed, sorted by name, and the same order is used
                        ' for both the combo items and the cached pairs.
                        DtAlberi = MMain.NT.Sistema.Tabella("Select nodename,gguid FROM so_trees WHERE root =1 ORDER BY nodename")
                        For Each RAlbero As DataRow In DtAlberi.Rows
                            RepC2.Items.Add(RAlbero("nodename"))
                            ' The saved id is compared with each row's gguid, and the matching
                            ' node name becomes the shown value. With duplicate ids, the last
                            ' matching row wins.
                            If RAlbero("gguid") = IdAlbero Then DescrAlbero = RAlbero("nodename")
                            ' Each cached entry is a two-element array: index 0 is the display
                            ' name and index 1 is the id. Both the lookup below and any later
                            ' translation back to an id rely on this layout.
                            Alberi.Add(New Object() {RAlbero("nodename"), RAlbero("gguid")})
                        Next
                    Else
                        ' With an existing combo, the saved id is mapped to a name from the cached
                        ' pairs, without querying the database again.
                        For Each L In Alberi
                            If L(1) = IdAlbero Then DescrAlbero = L(0)
                        Next
                    End If

                    ' When no node matches the saved id, the value is an empty string and the
                    ' selector appears blank.
                    Riga.Properties.Value = DescrAlbero

                    category1.ChildRows.Add(Riga)
                    ParametriCampo.Add(Riga)

                    'criptaggio
                    Riga = New EditorRow
                    ' The encryption flag row is built the same way for several types. It is
                    ' always added, but shown only on cloud systems.
                    Riga.Properties.Caption = MMain.NT.TR("CRIPTDATA")
                    Riga.Height = 25
                    Riga.Tag = "criptaggio"

                    Presente = False
                    For Each EditTrovato In VGridControl2.RepositoryItems
                        If TypeOf EditTrovato Is RepositoryItemCheckEdit Then
                            Dim PtrEdit As RepositoryItemCheckEdit = TryCast(EditTrovato, RepositoryItemCheckEdit)
                            ' An existing check editor is reused when its checked value compares
                            ' equal to True. The editor created just below has True as its checked
                            ' value, so it can be picked up by later encryption rows.
                            If PtrEdit.ValueChecked = True Then
                                Riga.Properties.RowEdit = PtrEdit
                                Presente = True
                                Exit For
                            End If
                        End If
                    Next

                    ' A True/False check editor is registered, and NullStyle Unchecked makes a
                    ' null value show as unchecked.
                    If Presente = False Then
                        Dim Rep As New RepositoryItemCheckEdit
                        Rep.NullStyle = StyleIndeterminate.Unchecked
                        Rep.ValueChecked = True
                        Rep.ValueUnchecked = False

                        VGridControl2.RepositoryItems.Add(Rep)
                        Riga.Properties.RowEdit = Rep
                    End If

                    category1.ChildRows.Add(Riga)
                    ' The row is hidden rather than left out. This keeps the set and order of rows
                    ' in ParametriCampo the same whether or not the system is cloud based.
                    If MMain.NT.Sistema.Cloud = False Then Riga.Visible = False
                    ParametriCampo.Add(Riga)


                    ' The flag always starts False on a rebuild. Any earlier value is not read
                    ' back from _Campo here.
                    Riga.Properties.Value = False

                ' Document-state fields get a link row that opens the state settings, plus the
                ' same encryption flag row.
                Case CDati.TipoCampo.StatoDocumento

                    Riga = New EditorRow
                    Riga.Properties.Caption = MMain.NT.TR("SETSTATE")
                    Riga.Height = 25
                    Riga.Tag = "statidocumento"

                    Presente = False
                    For Each EditTrovato In VGridControl2.RepositoryItems
                        If TypeOf EditTrovato Is RepositoryItemHyperLinkEdit Then
                            Dim PtrEdit As RepositoryItemHyperLinkEdit = TryCast(EditTrovato, RepositoryItemHyperLinkEdit)
                            If PtrEdit.Tag = "##statidocumento##" Then
                                Riga.Properties.RowEdit = PtrEdit
                                Presente = True
                                Exit For
                            End If
                        End If
                    Next

                    If Presente = False Then
                        Dim RepC2 As New RepositoryItemHyperLinkEdit
                        RepC2.Tag = "###statidocumento##"
                        RepC2.TextEditStyle = TextEditStyles.DisableTextEditor
                        ' The handler goes only on a newly created editor. An editor found by tag
                        ' keeps the handlers it already had.
                        AddHandler RepC2.Click, AddressOf PremutoStatiDocumento
                        VGridControl2.RepositoryItems.Add(RepC2)
                        Riga.Properties.RowEdit = RepC2
                    End If

                    ' As with the button parameters, the value is just the translated link text.
                    Riga.Properties.Value = MMain.NT.TR("IMPOST")
                    category1.ChildRows.Add(Riga)
                    ParametriCampo.Add(Riga)

                    'criptaggio
                    Riga = New EditorRow
                    ' This encryption row repeats the lookup, creation and cloud-only visibility
                    ' used for tree fields.
                    Riga.Properties.Caption = MMain.NT.TR("CRIPTDATA")
                    Riga.Height = 25
                    Riga.Tag = "criptaggio"

                    Presente = False
                    For Each EditTrovato In VGridControl2.RepositoryItems
                        If TypeOf EditTrovato Is RepositoryItemCheckEdit Then
                            Dim PtrEdit As RepositoryItemCheckEdit = TryCast(EditTrovato, RepositoryItemCheckEdit)
                            If PtrEdit.ValueChecked = True Then
                                Riga.Properties.RowEdit = PtrEdit
                                Presente = True
                                Exit For
                            End If
                        End If
                    Next

                    If Presente = False Then
                        Dim Rep As New RepositoryItemCheckEdit
                        Rep.NullStyle = StyleIndeterminate.Unchecked
                        Rep.ValueChecked = True
                        Rep.ValueUnchecked = False

                        VGridControl2.RepositoryItems.Add(Rep)
                        Riga.Properties.RowEdit = Rep
                    End If

                    category1.ChildRows.Add(Riga)
                    If MMain.NT.Sistema.Cloud = False Then Riga.Visible = False
                    ParametriCampo.Add(Riga)
                    ' Here the value is set after the row is listed. The grid shows the same False
                    ' either way.
                    Riga.Properties.Value = False

                ' Global counter fields get four rows: the counter selector, the manual-editing
                ' flag, a field for the year and a field for sync. The saved values for all four
                ' are read up front.
                Case CDati.TipoCampo.ContatoreGlobale

                    Riga = New EditorRow
                    Riga.Properties.Caption = MMain.NT.TR("SELECTCOUNTER")
                    Riga.Height = 25
                    Riga.Tag = "contatore"
                    Dim IdContatore As String = ""
                    Dim DescrContatore As String = ""
                    Dim IdCampoData As String = ""
                    Dim IdCampoSync As String = ""
                    ' Manual editing defaults to 0 when the "man" key is absent.
                    Dim ManualeAbilitata As Integer = 0
                    If Not IsNothing(_Campo.Parametri) Then
                        If _Campo.Parametri.ContainsKey("gcounter") = True Then
                            IdContatore = _Campo.Parametri("gcounter")
                        End If

                        If _Campo.Parametri.ContainsKey("man") = True Then
                            ' The stored parameter value is assigned to an Integer, so it is
                            ' converted implicitly. A non-numeric stored value would fail at this
                            ' point.
                            ManualeAbilitata = _Campo.Parametri("man")
                        End If

                        If _Campo.Parametri.ContainsKey("cmpdata") = True Then
                            IdCampoData = _Campo.Parametri("cmpdata")
                        End If

                        If _Campo.Parametri.ContainsKey("cmpsync") = True Then
                            IdCampoSync = _Campo.Parametri("cmpsync")
                        End If
                    End If

                    Presente = False
                    For Each EditTrovato In VGridControl2.RepositoryItems
                        If TypeOf EditTrovato Is RepositoryItemComboBox Then
                            Dim PtrEdit As RepositoryItemComboBox = TryCast(EditTrovato, RepositoryItemComboBox)
                            If PtrEdit.Tag = "##elencocontatori##" Then
                                Riga.Properties.RowEdit = PtrEdit
                                Presente = True
                                Exit For
                            End If
                        End If
                    Next

                    ' As with trees, the counter combo and the Contatori pair cache are rebuilt
                    ' together, only when no tagged combo already exists.
                    If Presente = False Then
                        Contatori.Clear()
                        Dim RepC2 As New RepositoryItemComboBox
                        RepC2.TextEditStyle = TextEditStyles.DisableTextEditor
                        RepC2.Tag = "##elencocontatori##"


                        ' The plus button for creating a counter is added only when the options
                        ' page object exists. Without it the combo offers only existing counters.
                        If IsNothing(MMain.FM.PaginaOpzioni) = False Then
                            Dim Buttone As New EditorButton
                            Buttone.Kind = ButtonPredefines.Plus
                            ' The button's Tag "0" is what BottoneNuovoContatore receives with the
                            ' click, through the button's properties.
                            Buttone.Tag = "0"
                            RepC2.Buttons.Add(Buttone)
                            AddHandler RepC2.ButtonClick, AddressOf BottoneNuovoContatore
                        End If

                        VGridControl2.RepositoryItems.Add(RepC2)
                        Riga.Properties.RowEdit = RepC2
                        Dim DtContatori As DataTable
                        ' Counters are listed by label in alphabetical order. Each label is added
                        ' to the combo and, together with its id, to Contatori.
                        DtContatori = MMain.NT.Sistema.Tabella("Select counterlabel, gguid FROM so_counters ORDER BY counterlabel")


                        For Each RContatori As DataRow In DtContatori.Rows
                            RepC2.Items.Add(RContatori("counterlabel"))
                            ' The label whose gguid equals the saved counter id becomes the shown
                            ' value. If none matches, the row stays blank.
                            If RContatori("gguid") = IdContatore Then DescrContatore = RContatori("counterlabel")
                            Contatori.Add(New Object() {RContatori("counterlabel"), RContatori("gguid")})
                        Next
                    Else
                        ' With an existing combo, the cached pairs (label at 0, id at 1) turn the
                        ' saved id into its label.
                        For Each L In Contatori
                            If L(1) = IdContatore Then DescrContatore = L(0)
                        Next
                    End If

                    Riga.Properties.Value = DescrContatore

                    category1.ChildRows.Add(Riga)
                    ParametriCampo.Add(Riga)

                    'Editing
                    Riga = New EditorRow
                    ' The manual-editing flag stores 1 or 0 rather than True/False, matching the
                    ' Integer read from "man".
                    Riga.Properties.Caption = MMain.NT.TR("MANUALEDITING")
                    Riga.Height = 25
                    Riga.Tag = "manuale"


                    Presente = False
                    ' This lookup takes the first check editor in the repository whatever its tag
                    ' or checked values. A new 1/0 editor is created only when the repository
                    ' holds no check editor at all.
                    For Each EditTrovato In VGridControl2.RepositoryItems
                        If TypeOf EditTrovato Is RepositoryItemCheckEdit Then
                            Dim PtrEdit As RepositoryItemCheckEdit = TryCast(EditTrovato, RepositoryItemCheckEdit)
                            Riga.Properties.RowEdit = PtrEdit
                            Presente = True
                            Exit For
                        End If
                    Next

                    If Presente = False Then
                        Dim Rep As New RepositoryItemCheckEdit
                        Rep.NullStyle = StyleIndeterminate.Unchecked
                        Rep.ValueChecked = 1
                        Rep.ValueUnchecked = 0
                        VGridControl2.RepositoryItems.Add(Rep)
                        Riga.Properties.RowEdit = Rep
                    End If


                    ' The saved integer goes through CONVBO before it becomes the check value.
                    Riga.Properties.Value = MMain.NT.CONVBO(ManualeAbilitata)
                    category1.ChildRows.Add(Riga)
                    ParametriCampo.Add(Riga)

                    'Campo Anno
                    Riga = New EditorRow
                    ' The year field row uses a combo tagged for the date fields. The same editor
                    ' is shared with the sync field row below.
                    Riga.Properties.Caption = MMain.NT.TR("FIELDCOMPYEAR")
                    Riga.Height = 25
                    Riga.Tag = "campodata"


                    Presente = False
                    For Each EditTrovato In VGridControl2.RepositoryItems
                        If TypeOf EditTrovato Is RepositoryItemComboBox Then
                            Dim PtrEdit As RepositoryItemComboBox = TryCast(EditTrovato, RepositoryItemComboBox)
                            If PtrEdit.Tag = "##campoannodata##" Then
                                Riga.Properties.RowEdit = PtrEdit
                                Presente = True
                                Exit For
                            End If
                        End If
                    Next

                    If Presente = False Then
                        Dim RepC2 As New RepositoryItemComboBox
                        RepC2.Tag = "##campoannodata##"
                        RepC2.TextEditStyle = TextEditStyles.DisableTextEditor
                        VGridControl2.RepositoryItems.Add(RepC2)
                        Riga.Properties.RowEdit = RepC2
                    End If

                    category1.ChildRows.Add(Riga)
                    ParametriCampo.Add(Riga)
                    ' CompilaAnnoData runs only after the row has an editor and sits in the grid,
                    ' and before the saved field id is assigned as its value.
                    CompilaAnnoData()
                    ' The saved field id from "cmpdata" becomes the value, or an empty string when
                    ' it is absent.
                    Riga.Properties.Value = IdCampoData

                    'Campo Per Sync
                    Riga = New EditorRow
                    ' The sync field row takes no editor of its own. It reuses the date-field
                    ' combo that was just found or created.
                    Riga.Properties.Caption = MMain.NT.TR("FIELDDATAFORSYNC")
                    Riga.Height = 25
                    Riga.Tag = "campodatasync"

                    ' No flag is checked after this loop. If no combo with that tag exists, the
                    ' row keeps the grid's default editor.
                    For Each EditTrovato In VGridControl2.RepositoryItems
                        If TypeOf EditTrovato Is RepositoryItemComboBox Then
                            Dim PtrEdit As RepositoryItemComboBox = TryCast(EditTrovato, RepositoryItemComboBox)
                            If PtrEdit.Tag = "##campoannodata##" Then
                                Riga.Properties.RowEdit = PtrEdit
                                Exit For
                            End If
                        End If
                    Next

                    category1.ChildRows.Add(Riga)
                    ParametriCampo.Add(Riga)
                    ' The value comes from the "cmpsync" parameter, or is empty when that key is
                    ' absent.
                    Riga.Properties.Value = IdCampoSync




                ' Date fields get a format row, a minute-step row and a set-to-today flag. Their
                ' saved settings come from the field's Stile, not from Parametri.
                Case CDati.TipoCampo.Data


                    ' Default step is "15" minutes and default format key is "data". Each default
                    ' is replaced only when Stile holds the matching key.
                    Dim StepSalvato As String = "15"
                    Dim DTypeSalvato As String = "data"
                    If Not IsNothing(_Campo.Stile) Then
                        If _Campo.Stile.ContainsKey("Step") = True Then
                            StepSalvato = _Campo.Stile("Step")
                        End If
                        If _Campo.Stile.ContainsKey("dtype") = True Then
                            DTypeSalvato = _Campo.Stile("dtype")
                        End If
                    End If
                    Dim RigaData As EditorRow = New EditorRow

                    RigaData = New EditorRow
                    ' The format row shows the display text of a format, taken from the first
                    ' element of an ElencoFormatiData entry.
                    RigaData.Properties.Caption = MMain.NT.TR("FORMAT")
                    RigaData.Height = 25
                    RigaData.Tag = "tipo"


                    Presente = False
                    For Each EditTrovato In VGridControl2.RepositoryItems
                        If TypeOf EditTrovato Is RepositoryItemComboBox Then
                            Dim PtrEdit As RepositoryItemComboBox = TryCast(EditTrovato, RepositoryItemComboBox)
                            If PtrEdit.Tag = "##formatodataora##" Then
                                RigaData.Properties.RowEdit = PtrEdit
                                Presente = True
                                Exit For
                            End If
                        End If
                    Next
                    ' The format keys are copied into a list so that the first key can be read by
                    ' position below.
                    Dim ElencoF As List(Of String) = New List(Of String)(ElencoFormatiData.Keys)
                    If Presente = False Then
                        Dim RepC2 As New RepositoryItemComboBox
                        RepC2.Tag = "###formatodataora##"

                        RepC2.TextEditStyle = TextEditStyles.DisableTextEditor
                        VGridControl2.RepositoryItems.Add(RepC2)
                        RigaData.Properties.RowEdit = RepC2
                        For Each ChiaveF In ElencoF
                            ' Each format adds its display text, the entry's first element, as a
                            ' combo item.
                            RepC2.Items.Add(ElencoFormatiData(ChiaveF)(0))
                        Next
                        ' A newly built combo makes the row start on the first format's text. The
                        ' assignment after the row is listed then replaces this.
                        RigaData.Properties.Value = ElencoFormatiData(ElencoF(0))(0)
                    End If

                    category1.ChildRows.Add(RigaData)
                    ParametriCampo.Add(RigaData)

                    ' The shown format is always set from the saved or default dtype key. With no
                    ' saved style, the "data" entry's text is shown.
                    RigaData.Properties.Value = ElencoFormatiData(DTypeSalvato)(0)

                    RigaData = New EditorRow
                    ' The minute-step row offers a fixed list of step values.
                    RigaData.Properties.Caption = MMain.NT.TR("STEPMINUTE")
                    RigaData.Height = 25
                    RigaData.Tag = "Step"


                    Presente = False
                    For Each EditTrovato In VGridControl2.RepositoryItems
                        If TypeOf EditTrovato Is RepositoryItemComboBox Then
                            Dim PtrEdit As RepositoryItemComboBox = TryCast(EditTrovato, RepositoryItemComboBox)
                            If PtrEdit.Tag = "##stepminuti##" Then
                                RigaData.Properties.RowEdit = PtrEdit
                                Presente = True
                                Exit For
                            End If
                        End If
                    Next

                    If Presente = False Then
                        Dim RepC2 As New RepositoryItemComboBox
                        RepC2.Tag = "###stepminuti##"
                        RepC2.TextEditStyle = TextEditStyles.DisableTextEditor
                        VGridControl2.RepositoryItems.Add(RepC2)
                        RigaData.Properties.RowEdit = RepC2
                        ' The allowed steps are 1, 2, 5, 15 and 30 minutes, added as strings so
                        ' they compare with the string read from Stile.
                        RepC2.Items.Add("1")
                        RepC2.Items.Add("2")
                        RepC2.Items.Add("5")
                        RepC2.Items.Add("15")
                        RepC2.Items.Add("30")
                        RigaData.Properties.Value = "15"
                    End If

                    category1.ChildRows.Add(RigaData)
                    ParametriCampo.Add(RigaData)
                    ' The saved step string replaces the "15" set when the combo was built. If
                    ' Stile held a step not in the list, that text is still shown as the value.
                    RigaData.Properties.Value = StepSalvato

                    RigaData = New EditorRow
                    ' The set-to-today flag gets a new 1/0 check editor on every rebuild, with no
                    ' repository lookup first.
                    RigaData.Properties.Caption = MMain.NT.TR("SETTOTODAY")
                    RigaData.Height = 25
                    RigaData.Tag = "DEFVALORE"
                    Dim RepCheck As New RepositoryItemCheckEdit
                    RepCheck.NullStyle = StyleIndeterminate.Unchecked
                    RepCheck.ValueChecked = 1
                    RepCheck.ValueUnchecked = 0
                    VGridControl2.RepositoryItems.Add(RepCheck)
                    RigaData.Properties.RowEdit = RepCheck
                    ' This flag always starts at 0 on a rebuild.
                    RigaData.Properties.Value = 0

                    category1.ChildRows.Add(RigaData)
                    ParametriCampo.Add(RigaData)


                ' Percentage, currency and decimal fields share the decimals row, sum-on-column
                ' flag and default-value row. Only currency fields also get the currency row.
                Case CDati.TipoCampo.Percentuale, CDati.TipoCampo.Valuta, CDati.TipoCampo.NumeroVirgola
                    ' Two decimals is the default when Parametri has no "ND" key. The stored value
                    ' is converted implicitly to Integer.
                    Dim IntN As Integer = 2
                    If Not IsNothing(_Campo.Parametri) Then
                        If _Campo.Parametri.ContainsKey("ND") = True Then
                            IntN = _Campo.Parametri("ND")
                        End If
                    End If
                    Riga = New EditorRow
                    Riga.Properties.Caption = MMain.NT.TR("DECIMALNUMBER")
                    Riga.Height = 25
                    Riga.Tag = "ND"
                    ' RigaND keeps a reference to the decimals row, so that row stays reachable
                    ' after Riga is reassigned.
                    Dim RigaND As EditorRow = Riga

                    Presente = False
                    For Each EditTrovato In VGridControl2.RepositoryItems
                        If TypeOf EditTrovato Is RepositoryItemSpinEdit Then
                            Dim PtrEdit As RepositoryItemSpinEdit = TryCast(EditTrovato, RepositoryItemSpinEdit)
                            If PtrEdit.Tag = "##numerodecimali##" Then
                                RigaND.Properties.RowEdit = PtrEdit
                                Presente = True
                                Exit For
                            End If
                        End If
                    Next

                    If Presente = False Then
                        Dim RepC2 As New RepositoryItemSpinEdit
                        RepC2.Tag = "###numerodecimali##"
                        RepC2.IsFloatValue = False
                        RigaND.Properties.RowEdit = RepC2
                    End If

                    ' The decimals value is set before the row is added to the category.
                    RigaND.Properties.Value = IntN
                    category1.ChildRows.Add(RigaND)
                    ParametriCampo.Add(RigaND)


                    ' The currency row is built only for the Valuta type, so it appears between
                    ' the decimals row and the sum flag only for currency fields.
                    If _TipoCampoAttuale = CDati.TipoCampo.Valuta Then
                        Dim Valuta As String = ""

                        If Not IsNothing(_Campo.Parametri) Then
                            If _Campo.Parametri.ContainsKey("CU1") = True Then
                                Valuta = _Campo.Parametri("CU1")
                            End If
                        End If

                        Riga = New EditorRow
                        Riga.Properties.Caption = MMain.NT.TR("CURRENCY")
                        Riga.Height = 25
                        Riga.Tag = "cult"

                        Presente = False
                        For Each EditTrovato In VGridControl2.RepositoryItems
                            If TypeOf EditTrovato Is RepositoryItemComboBox Then
                                Dim PtrEdit As RepositoryItemComboBox = TryCast(EditTrovato, RepositoryItemComboBox)
                                If PtrEdit.Tag = "##elencovalute##" Then
                                    Riga.Properties.RowEdit = PtrEdit
                                    Presente = True
                                    Exit For
                                End If
                            End If
                        Next

                        ' The currency keys are copied into a list so that the combo can be filled
                        ' in key order.
                        Dim ElencoF As List(Of String) = New List(Of String)(ElencoTipoValute.Keys)
                        If Presente = False Then
                            Dim Rept1 As New RepositoryItemComboBox
                            Rept1.Tag = "###elencovalute##"

                            Rept1.TextEditStyle = TextEditStyles.DisableTextEditor
                            VGridControl2.RepositoryItems.Add(Rept1)
                            Riga.Properties.RowEdit = Rept1
                            For Each ChiaveF In ElencoF
                                ' Each item's text is an entry's first and second elements joined
                                ' by " - ". The values set below are built the same way so they
                                ' match an item.
                                Rept1.Items.Add(ElencoTipoValute(ChiaveF)(0) & " - " & ElencoTipoValute(ChiaveF)(1))
                            Next
                        End If

                        ' The current culture name, for example "it-IT", is used as a key. If the
                        ' currency table has that key, the row starts on that culture's currency.
                        Dim Chiave As String = System.Globalization.CultureInfo.CurrentCulture.Name
                        If ElencoTipoValute.ContainsKey(Chiave) = True Then
                            Riga.Properties.Value = ElencoTipoValute(Chiave)(0) & " - " & ElencoTipoValute(Chiave)(1)
                        End If

                        ' A saved "CU1" key takes priority over the culture default, but only when
                        ' it is found in the currency table. Otherwise the culture choice, or a
                        ' blank value, stays.
                        If Valuta <> "" Then
                            If ElencoTipoValute.ContainsKey(Valuta) = True Then
                                Riga.Properties.Value = ElencoTipoValute(Valuta)(0) & " - " & ElencoTipoValute(Valuta)(1)
                            End If
                        End If

                        category1.ChildRows.Add(Riga)
                        ParametriCampo.Add(Riga)
                    End If

                    ' FCO defaults to 0, meaning no sum on the column, unless Parametri stores a
                    ' value for it.
                    Dim FCO As Integer = 0

                    If Not IsNothing(_Campo.Parametri) Then
                        If _Campo.Parametri.ContainsKey("FCO") = True Then
                            FCO = _Campo.Parametri("FCO")
                        End If
                    End If

                    Riga = New EditorRow
                    Riga.Properties.Caption = MMain.NT.TR("SUMONCOLUMN")
                    Riga.Height = 25
                    Riga.Tag = "sommasucolonna"

                    ' Like the manual-editing flag, this row takes whichever check editor the
                    ' repository holds first and creates a 1/0 editor only if there is none.
                    Presente = False
                    For Each EditTrovato In VGridControl2.RepositoryItems
                        If TypeOf EditTrovato Is RepositoryItemCheckEdit Then
                            Dim PtrEdit As RepositoryItemCheckEdit = TryCast(EditTrovato, RepositoryItemCheckEdit)
                            Riga.Properties.RowEdit = PtrEdit
                            Presente = True
                            Exit For
                        End If
                    Next

                    If Presente = False Then
                        Dim Rep As New RepositoryItemCheckEdit
                        Rep.NullStyle = StyleIndeterminate.Unchecked
                        Rep.ValueChecked = 1
                        Rep.ValueUnchecked = 0
                        VGridControl2.RepositoryItems.Add(Rep)
                        Riga.Properties.RowEdit = Rep
                    End If

                    category1.ChildRows.Add(Riga)
                    ' The saved flag is converted through CONVBO and set after the row is in the
                    ' category.
                    Riga.Properties.Value = MMain.NT.CONVBO(FCO)
                    ParametriCampo.Add(Riga)


                    ' The default-value row gets no RowEdit, so it uses the grid's default text
                    ' editor and always starts empty.
                    Riga = New EditorRow
                    Riga.Properties.Caption = MMain.NT.TR("DEFAULTVALUE")
                    Riga.Height = 25
                    Riga.Tag = "DEFVALORE"
                    Riga.Properties.Value = ""

                    category1.ChildRows.Add(Riga)
                    ParametriCampo.Add(Riga)

                ' Sub-table fields get the most rows: main table and condition, matching links, a
                ' free-text flag, a no-duplicates flag, a new-record matching link, sub-table and
                ' its condition, four hidden rows, a second-level matching link and the encryption
                ' flag.
                Case CDati.TipoCampo.SottoTabella

                    'Selezione tabella
                    Dim TabelleDiSistemaDict As Dictionary(Of String, Double)
                    ' The system table list is a dictionary keyed by table name, and only its keys
                    ' are used here.
                    TabelleDiSistemaDict = MMain.NT.Sistema.ElencoTabelle


                    Dim TabelleDiSistema As List(Of String)
                    ' The names are copied into a list, which both the main-table and sub-table
                    ' combos are filled from.
                    TabelleDiSistema = New List(Of String)(TabelleDiSistemaDict.Keys)

                    Dim RepL As EditorRow
                    RepL = New EditorRow
                    RepL.Properties.Caption = MMain.NT.TR("TABLEPRINC")
                    RepL.Height = 25
                    RepL.Tag = "tablename"
                    RepL.Properties.Value = ""

                    Presente = False
                    For Each EditTrovato In VGridControl2.RepositoryItems
                        If TypeOf EditTrovato Is RepositoryItemComboBox Then
                            Dim PtrEdit As RepositoryItemComboBox = TryCast(EditTrovato, RepositoryItemComboBox)
                            If PtrEdit.Tag = "##elencotabelle##" Then
                                RepL.Properties.RowEdit = PtrEdit
                                Presente = True
                                Exit For
                            End If
                        End If
                    Next

                    ' The main-table combo is filled only when it is created. A combo found by the
                    ' lookup keeps its previous items.
                    If Presente = False Then
                        Dim Repcombo As New RepositoryItemComboBox
                        Repcombo.Tag = "###elencotabelle##"
                        Repcombo.TextEditStyle = TextEditStyles.DisableTextEditor
                        VGridControl2.RepositoryItems.Add(Repcombo)
                        RepL.Properties.RowEdit = Repcombo
                        ' An empty first item lets the user choose no table.
                        Repcombo.Items.Add("")
                        For Each Tabella In TabelleDiSistema
                            ' The first three characters are compared in lower case, so "SO_users"
                            ' and "lo_temp" are left out while "orders" is listed.
                            If LCase(Mid(Tabella, 1, 3)) <> "so_" And LCase(Mid(Tabella, 1, 3)) <> "lo_" Then
                                Repcombo.Items.Add(Tabella)
                            End If
                        Next

                    End If

                    ' The main table always starts unselected on a rebuild.
                    RepL.Properties.Value = ""
                    category1.ChildRows.Add(RepL)
                    ParametriCampo.Add(RepL)


                    'Condizione se presente
                    RepL = New EditorRow
                    RepL.Properties.Caption = MMain.NT.TR("CONDITIONPRINC")
                    RepL.Height = 25
                    ' The main-table condition is a plain text row with the grid's default editor,
                    ' starting empty.
                    RepL.Tag = "cond"
                    RepL.Properties.Value = ""

                    category1.ChildRows.Add(RepL)
                    ParametriCampo.Add(RepL)

                    'Abbinamenti
                    RepL = New EditorRow
                    RepL.Properties.Caption = MMain.NT.TR("")
                    RepL.Height = 25
                    ' This row opens the main-table matching settings through
                    ' PremutoAbbinamentiSottoTabelle, and its value is only the translated link
                    ' text.
                    RepL.Tag = "abbinamenti"

                    Presente = False
                    For Each EditTrovato In VGridControl2.RepositoryItems
                        If TypeOf EditTrovato Is RepositoryItemHyperLinkEdit Then
                            Dim PtrEdit As RepositoryItemHyperLinkEdit = TryCast(EditTrovato, RepositoryItemHyperLinkEdit)
                            If PtrEdit.Tag = "##abbinamentisottotabella##" Then
                                RepL.Properties.RowEdit = PtrEdit
                                Presente = True
                                Exit For
                            End If
                        End If
                    Next

                    If Presente = False Then
                        Dim RepHype As New RepositoryItemHyperLinkEdit
                        RepHype.Tag = "###abbinamentisottotabella##"
                        RepHype.TextEditStyle = TextEditStyles.DisableTextEditor
                        ' The click handler is attached only to a hyperlink editor created here.
                        AddHandler RepHype.Click, AddressOf PremutoAbbinamentiSottoTabelle
                        VGridControl2.RepositoryItems.Add(RepHype)
                        RepL.Properties.RowEdit = RepHype
                    End If


                    RepL.Properties.Value = MMain.NT.TR("IMPOST")
                    category1.ChildRows.Add(RepL)
                    ParametriCampo.Add(RepL)


                    RepL = New EditorRow
                    RepL.Properties.Caption = MMain.NT.TR("TEXTFREE")
                    RepL.Height = 25
                    ' The free-text flag uses the first check editor found in the repository, or a
                    ' new 1/0 editor when there is none.
                    RepL.Tag = "txt"

                    Presente = False
                    For Each EditTrovato In VGridControl2.RepositoryItems
                        If TypeOf EditTrovato Is RepositoryItemCheckEdit Then
                            Dim PtrEdit As RepositoryItemCheckEdit = TryCast(EditTrovato, RepositoryItemCheckEdit)
                            RepL.Properties.RowEdit = PtrEdit
                            Presente = True
                            Exit For
                        End If
                    Next

                    If Presente = False Then
                        Dim Rep As New RepositoryItemCheckEdit
                        Rep.NullStyle = StyleIndeterminate.Unchecked
                        Rep.ValueChecked = 1
                        Rep.ValueUnchecked = 0
                        VGridControl2.RepositoryItems.Add(Rep)
                        RepL.Properties.RowEdit = Rep
                    End If

                    ' Unlike the other flags, free text starts checked, as True.
                    RepL.Properties.Value = True
                    category1.ChildRows.Add(RepL)
                    ParametriCampo.Add(RepL)

                    'Duplicati
                    RepL = New EditorRow
                    RepL.Properties.Caption = MMain.NT.TR("NODUPLICATIONPER")
                    RepL.Height = 25
                    ' The no-duplicates flag has its own check editor with the Tag "NODUP".
                    ' Created and looked-up editors share that exact tag, so the editor can be
                    ' found again on later rebuilds.
                    RepL.Tag = "duplicati"


                    Presente = False
                    For Each EditTrovato In VGridControl2.RepositoryItems
                        If TypeOf EditTrovato Is RepositoryItemCheckEdit Then
                            Dim PtrEdit As RepositoryItemCheckEdit = TryCast(EditTrovato, RepositoryItemCheckEdit)
                            If PtrEdit.Tag = "NODUP" Then
                                RepL.Properties.RowEdit = PtrEdit
                                Presente = True
                                Exit For
                            End If
                        End If
                    Next

                    If Presente = False Then
                        Dim Rep As New RepositoryItemCheckEdit
                        Rep.NullStyle = StyleIndeterminate.Unchecked
                        Rep.ValueChecked = 1
                        Rep.ValueUnchecked = 0
                        Rep.Tag = "NODUP"

                        VGridControl2.RepositoryItems.Add(Rep)
                        RepL.Properties.RowEdit = Rep
                    End If

                    ' A saved "NODUP" value is converted with CInt to match the editor's 1/0
                    ' values, and an absent key gives 0. Parametri is read through Campo here,
                    ' with no Nothing check.
                    If Campo.Parametri.ContainsKey("NODUP") = True Then
                        RepL.Properties.Value = CInt(Campo.Parametri("NODUP"))
                    Else
                        RepL.Properties.Value = 0
                    End If

                    category1.ChildRows.Add(RepL)
                    ParametriCampo.Add(RepL)

                    RepL = New EditorRow
                    RepL.Properties.Caption = MMain.NT.TR("MATCHNEW")
                    RepL.Height = 25
                    ' The new-record matching link opens its settings through
                    ' PremutoAbbinamentiNuovoSottoTabelle.
                    RepL.Tag = "abbinamentinuovo"


                    Presente = False
                    For Each EditTrovato In VGridControl2.RepositoryItems
                        If TypeOf EditTrovato Is RepositoryItemHyperLinkEdit Then
                            Dim PtrEdit As RepositoryItemHyperLinkEdit = TryCast(EditTrovato, RepositoryItemHyperLinkEdit)
                            If PtrEdit.Tag = "##abbinamentinuovosottotabella##" Then
                                RepL.Properties.RowEdit = PtrEdit
                                Presente = True
                                Exit For
                            End If
                        End If
                    Next

                    If Presente = False Then
                        Dim RepHype As New RepositoryItemHyperLinkEdit
                        RepHype.Tag = "###abbinamentinuovosottotabella##"
                        RepHype.TextEditStyle = TextEditStyles.DisableTextEditor
                        AddHandler RepHype.Click, AddressOf PremutoAbbinamentiNuovoSottoTabelle
                        VGridControl2.RepositoryItems.Add(RepHype)
                        RepL.Properties.RowEdit = RepHype
                    End If

                    RepL.Properties.Value = MMain.NT.TR("IMPOST")
                    category1.ChildRows.Add(RepL)
                    ParametriCampo.Add(RepL)

                    'Selezione sotto tabella
                    RepL = New EditorRow
                    ' The sub-table combo is filled with the same filtered table list as the
                    ' main-table combo, blank entry first.
                    RepL.Properties.Caption = MMain.NT.TR("TABLESEC")
                    RepL.Height = 25
                    RepL.Tag = "nomesottotabella"

                    Presente = False
                    For Each EditTrovato In VGridControl2.RepositoryItems
                        If TypeOf EditTrovato Is RepositoryItemComboBox Then
                            Dim PtrEdit As RepositoryItemComboBox = TryCast(EditTrovato, RepositoryItemComboBox)
                            If PtrEdit.Tag = "##elencosottotabelle##" Then
                                RepL.Properties.RowEdit = PtrEdit
                                Presente = True
                                Exit For
                            End If
                        End If
                    Next

                    If Presente = False Then
                        Dim Repcombo As New RepositoryItemComboBox
                        Repcombo.Tag = "###elencosottotabelle##"

                        Repcombo.TextEditStyle = TextEditStyles.DisableTextEditor
                        VGridControl2.RepositoryItems.Add(Repcombo)
                        RepL.Properties.RowEdit = Repcombo
                        Repcombo.Items.Add("")
                        ' The same prefix filter leaves out tables whose names start with so_ or
                        ' lo_, in any letter case.
                        For Each Tabella In TabelleDiSistema
                            If LCase(Mid(Tabella, 1, 3)) <> "so_" And LCase(Mid(Tabella, 1, 3)) <> "lo_" Then
                                Repcombo.Items.Add(Tabella)
                            End If
                        Next
                    End If

                    RepL.Properties.Value = ""
                    category1.ChildRows.Add(RepL)
                    ParametriCampo.Add(RepL)

                    'Condizione se presente
                    RepL = New EditorRow
                    RepL.Properties.Caption = MMain.NT.TR("CONDITIONSEC")
                    RepL.Height = 25
                    ' The sub-table condition row gets its own new text editor, which is not
                    ' registered in the repository.
                    RepL.Tag = "conds"
                    Dim Rupd As New RepositoryItemTextEdit
                    RepL.Properties.RowEdit = Rupd
                    RepL.Properties.Value = ""

                    category1.ChildRows.Add(RepL)
                    ParametriCampo.Add(RepL)

                    'Container
                    RepL = New EditorRow
                    ' Four hidden rows tagged "XXX" with empty values follow. They take four
                    ' positions in ParametriCampo between the sub-table condition and the
                    ' second-level matching link, without appearing in the grid.
                    RepL.Properties.Caption = "XXX"
                    RepL.Height = 25
                    RepL.Tag = "XXX"
                    RepL.Properties.Value = ""
                    RepL.Visible = False
                    category1.ChildRows.Add(RepL)
                    ParametriCampo.Add(RepL)

                    RepL = New EditorRow
                    RepL.Properties.Caption = "XXX"
                    RepL.Height = 25
                    RepL.Tag = "XXX"
                    RepL.Properties.Value = ""
                    RepL.Visible = False
                    category1.ChildRows.Add(RepL)
                    ParametriCampo.Add(RepL)

                    RepL = New EditorRow
                    RepL.Properties.Caption = "XXX"
                    RepL.Height = 25
                    RepL.Tag = "XXX"
                    RepL.Properties.Value = ""
                    RepL.Visible = False
                    category1.ChildRows.Add(RepL)
                    ParametriCampo.Add(RepL)

                    RepL = New EditorRow
                    RepL.Properties.Caption = "XXX"
                    RepL.Height = 25
                    RepL.Tag = "XXX"
                    RepL.Properties.Value = ""
                    RepL.Visible = False
                    category1.ChildRows.Add(RepL)
                    ParametriCampo.Add(RepL)

                    'Abbinamenti 2
                    RepL = New EditorRow
                    ' This row gets no Tag, unlike the other parameter rows. Its link opens
                    ' PremutoAbbinamentiSottoSottoTabelle.
                    RepL.Properties.Caption = MMain.NT.TR("MATCHSEC")
                    RepL.Height = 25
                    RepL.Properties.Value = ""

                    Presente = False
                    For Each EditTrovato In VGridControl2.RepositoryItems
                        If TypeOf EditTrovato Is RepositoryItemHyperLinkEdit Then
                            Dim PtrEdit As RepositoryItemHyperLinkEdit = TryCast(EditTrovato, RepositoryItemHyperLinkEdit)
                            If PtrEdit.Tag = "##abbinamentisottosottotabella##" Then
                                RepL.Properties.RowEdit = PtrEdit
                                Presente = True
                                Exit For
                            End If
                        End If
                    Next

                    If Presente = False Then
                        Dim RepHype As New RepositoryItemHyperLinkEdit
                        RepHype.Tag = "###abbinamentisottosottotabella##"
                        RepHype.TextEditStyle = TextEditStyles.DisableTextEditor
                        AddHandler RepHype.Click, AddressOf PremutoAbbinamentiSottoSottoTabelle
                        VGridControl2.RepositoryItems.Add(RepHype)
                        RepL.Properties.RowEdit = RepHype
                    End If

                    RepL.Properties.Value = MMain.NT.TR("IMPOST")
                    category1.ChildRows.Add(RepL)
                    ParametriCampo.Add(RepL)

                    'criptaggio
                    Riga = New EditorRow
                    ' The closing encryption row is built as for the other types: lookup by True
                    ' checked value, otherwise a new True/False editor, hidden off cloud.
                    Riga.Properties.Caption = MMain.NT.TR("CRIPTDATA")
                    Riga.Height = 25
                    Riga.Tag = "criptaggio"

                    Presente = False
                    For Each EditTrovato In VGridControl2.RepositoryItems
                        If TypeOf EditTrovato Is RepositoryItemCheckEdit Then
                            Dim PtrEdit As RepositoryItemCheckEdit = TryCast(EditTrovato, RepositoryItemCheckEdit)
                            If PtrEdit.ValueChecked = True Then
                                Riga.Properties.RowEdit = PtrEdit
                                Presente = True
                                Exit For
                            End If
                        End If
                    Next

                    If Presente = False Then
                        Dim Rep As New RepositoryItemCheckEdit
                        Rep.NullStyle = StyleIndeterminate.Unchecked
                        Rep.ValueChecked = True
                        Rep.ValueUnchecked = False

                        VGridControl2.RepositoryItems.Add(Rep)
                        Riga.Properties.RowEdit = Rep
                    End If

                    category1.ChildRows.Add(Riga)
                    If MMain.NT.Sistema.Cloud = False Then Riga.Visible = False
                    ParametriCampo.Add(Riga)


                    Riga.Properties.Value = False

                ' The three list types share a list selector, a default-value row and the
                ' encryption flag. The selector shows the list name, while the saved "glist"
                ' parameter holds its id.
                Case CDati.TipoCampo.Elenco, CDati.TipoCampo.ElencoStati, CDati.TipoCampo.ElencoCheck

                    Riga = New EditorRow
                    Riga.Properties.Caption = MMain.NT.TR("SELECTLIST")
                    Riga.Height = 25
                    Riga.Tag = "elenco"
                    Dim IdLista As String = ""
                    Dim DescrLista As String = ""
                    If Not IsNothing(_Campo.Parametri) Then
                        ' The saved list id stays empty when Parametri is Nothing or lacks
                        ' "glist", which leaves the selector blank.
                        If _Campo.Parametri.ContainsKey("glist") = True Then
                            IdLista = _Campo.Parametri("glist")
                        End If
                    End If

                    Presente = False
                    For Each EditTrovato In VGridControl2.RepositoryItems
                        If TypeOf EditTrovato Is RepositoryItemComboBox Then
                            Dim PtrEdit As RepositoryItemComboBox = TryCast(EditTrovato, RepositoryItemComboBox)
                            If PtrEdit.Tag = "##elencoelenchi##" Then
                                Riga.Properties.RowEdit = PtrEdit
                                Presente = True
                                Exit For
                            End If
                        End If
                    Next

                    ' As with trees and counters, the list combo and the Elenchi pair cache are
                    ' rebuilt together only when no tagged combo exists.
                    If Presente = False Then
                        Elenchi.Clear()
                        Dim RepC2 As New RepositoryItemComboBox
                        RepC2.TextEditStyle = TextEditStyles.DisableTextEditor
                        RepC2.Tag = "##elencoelenchi##"

                        ' Unlike the counter selector, the list selector always gets a plus
                        ' button, handled by BottoneNuovoElenco.
                        Dim Buttone As New EditorButton
                        Buttone.Kind = ButtonPredefines.Plus
                        Buttone.Tag = "0"
                        RepC2.Buttons.Add(Buttone)
                        AddHandler RepC2.ButtonClick, AddressOf BottoneNuovoElenco

                        VGridControl2.RepositoryItems.Add(RepC2)
                        Riga.Properties.RowEdit = RepC2
                        Dim DtElenchi As DataTable
                        ' Lists are loaded in name order, and each name goes into the combo while
                        ' its name and id pair goes into Elenchi.
                        DtElenchi = MMain.NT.Sistema.Tabella("Select listname, gguid FROM so_lists ORDER BY listname")

                        For Each RElenco As DataRow In DtElenchi.Rows
                            RepC2.Items.Add(RElenco("listname"))
                            ' The list whose gguid equals the saved id gives the shown name.
                            If RElenco("gguid") = IdLista Then DescrLista = RElenco("listname")
                            Elenchi.Add(New Object() {RElenco("listname"), RElenco("gguid")})
                        Next
                    Else
                        For Each L In Elenchi
                            If L(1) = IdLista Then DescrLista = L(0)
                        Next
                    End If

                    ' When no list matches, the selector is blank.
                    Riga.Properties.Value = DescrLista

                    category1.ChildRows.Add(Riga)
                    ParametriCampo.Add(Riga)

                    Riga = New EditorRow
                    ' Default value is a plain text row with the grid's default editor, starting
                    ' empty.
                    Riga.Properties.Caption = MMain.NT.TR("DEFAULTVALUE")
                    Riga.Height = 25
                    Riga.Tag = "DEFVALORE"

                    Riga.Properties.Value = ""

                    category1.ChildRows.Add(Riga)
                    ParametriCampo.Add(Riga)

                    'criptaggio
                    Riga = New EditorRow
                    ' Encryption flag, built and hidden off cloud just as for the other types.
                    Riga.Properties.Caption = MMain.NT.TR("CRIPTDATA")
                    Riga.Height = 25
                    Riga.Tag = "criptaggio"

                    Presente = False
                    For Each EditTrovato In VGridControl2.RepositoryItems
                        If TypeOf EditTrovato Is RepositoryItemCheckEdit Then
                            Dim PtrEdit As RepositoryItemCheckEdit = TryCast(EditTrovato, RepositoryItemCheckEdit)
                            If PtrEdit.ValueChecked = True Then
                                Riga.Properties.RowEdit = PtrEdit
                                Presente = True
                                Exit For
                            End If
                        End If
                    Next

                    If Presente = False Then
                        Dim Rep As New RepositoryItemCheckEdit
                        Rep.NullStyle = StyleIndeterminate.Unchecked
                        Rep.ValueChecked = True
                        Rep.ValueUnchecked = False

                        VGridControl2.RepositoryItems.Add(Rep)
                        Riga.Properties.RowEdit = Rep
                    End If

                    category1.ChildRows.Add(Riga)
                    If MMain.NT.Sistema.Cloud = False Then Riga.Visible = False
                    ParametriCampo.Add(Riga)


                    Riga.Properties.Value = False

            End Select

            ' The second Select adds rows shared by several types after the type-specific ones.
            ' Testo appears both here and in the text-only block further down, so its rows come
            ' from both.
            Select Case _TipoCampoAttuale
                ' Every text-like type gets a no-duplicates flag, a default-value row and an
                ' encryption flag, in that order.
                Case CDati.TipoCampo.Html, CDati.TipoCampo.Nota, CDati.TipoCampo.Telefono, CDati.TipoCampo.Email, CDati.TipoCampo.Link, CDati.TipoCampo.Testo
                    'Duplicati
                    Dim RigaDup As EditorRow = New EditorRow
                    RigaDup.Properties.Caption = MMain.NT.TR("NODUPLICATIONPER")
                    RigaDup.Height = 25
                    RigaDup.Tag = "duplicati"


                    Presente = False
                    For Each EditTrovato In VGridControl2.RepositoryItems
                        If TypeOf EditTrovato Is RepositoryItemCheckEdit Then
                            Dim PtrEdit As RepositoryItemCheckEdit = TryCast(EditTrovato, RepositoryItemCheckEdit)
                            ' Only the check editor tagged "NODUP" is reused here, the same one
                            ' the sub-table branch uses.
                            If PtrEdit.Tag = "NODUP" Then
                                RigaDup.Properties.RowEdit = PtrEdit
                                Presente = True
                                Exit For
                            End If
                        End If
                    Next

                    If Presente = False Then
                        Dim Rep As New RepositoryItemCheckEdit
                        Rep.NullStyle = StyleIndeterminate.Unchecked
                        Rep.ValueChecked = 1
                        Rep.ValueUnchecked = 0
                        Rep.Tag = "NODUP"

                        VGridControl2.RepositoryItems.Add(Rep)
                        RigaDup.Properties.RowEdit = Rep
                    End If

                    ' The saved "NODUP" value is turned into 1 or 0 with CInt, and an absent key
                    ' gives 0. As above, Campo.Parametri is read with no Nothing check.
                    If Campo.Parametri.ContainsKey("NODUP") = True Then
                        RigaDup.Properties.Value = CInt(Campo.Parametri("NODUP"))
                    Else
                        RigaDup.Properties.Value = 0
                    End If

                    category1.ChildRows.Add(RigaDup)
                    ParametriCampo.Add(RigaDup)

                    RigaDup = New EditorRow
                    RigaDup.Properties.Caption = MMain.NT.TR("DEFAULTVALUE")
                    RigaDup.Height = 25
                    RigaDup.Tag = "DEFVALORE"
                    ' Default value starts as empty text on every rebuild.
                    RigaDup.Properties.Value = ""

                    category1.ChildRows.Add(RigaDup)
                    ParametriCampo.Add(RigaDup)

                    'criptaggio

                    RigaDup = New EditorRow
                    RigaDup.Properties.Caption = MMain.NT.TR("CRIPTDATA")
                    RigaDup.Height = 25
                    RigaDup.Tag = "criptaggio"

                    Presente = False
                    For Each EditTrovato In VGridControl2.RepositoryItems
                        If TypeOf EditTrovato Is RepositoryItemCheckEdit Then
                            Dim PtrEdit As RepositoryItemCheckEdit = TryCast(EditTrovato, RepositoryItemCheckEdit)
                            If PtrEdit.ValueChecked = True Then
                                RigaDup.Properties.RowEdit = PtrEdit
                                Presente = True
                                Exit For
                            End If
                        End If
                    Next

                    If Presente = False Then
                        Dim Rep As New RepositoryItemCheckEdit
                        Rep.NullStyle = StyleIndeterminate.Unchecked
                        Rep.ValueChecked = True
                        Rep.ValueUnchecked = False

                        VGridControl2.RepositoryItems.Add(Rep)
                        RigaDup.Properties.RowEdit = Rep
                    End If

                    category1.ChildRows.Add(RigaDup)
                    ' The encryption row is hidden on non-cloud systems but still recorded, as for
                    ' the other types.
                    If MMain.NT.Sistema.Cloud = False Then RigaDup.Visible = False
                    ParametriCampo.Add(RigaDup)


                    RigaDup.Properties.Value = False
                ' Check and integer fields get only a default-value text row.
                Case CDati.TipoCampo.Check, CDati.TipoCampo.NumeroIntero, CDati.TipoCampo.NumeroInteroBIG
                    Dim RigaDefVal As EditorRow = New EditorRow


                    RigaDefVal.Properties.Caption = MMain.NT.TR("DEFAULTVALUE")
                    RigaDefVal.Height = 25
                    RigaDefVal.Tag = "DEFVALORE"

                    RigaDefVal.Properties.Value = ""

                    category1.ChildRows.Add(RigaDefVal)
                    ParametriCampo.Add(RigaDefVal)
            End Select

            ' User-list fields get one extra flag, and it is added after any rows from the two
            ' Select blocks.
            If _TipoCampoAttuale = CDati.TipoCampo.ElencoUtenti Then

                Dim RigaData As EditorRow = New EditorRow
                RigaData = New EditorRow
                RigaData.Properties.Caption = MMain.NT.TR("ONLYUSEREASY")
                RigaData.Height = 25
                RigaData.Tag = "SOLOEASY"


                Presente = False
                For Each EditTrovato In VGridControl2.RepositoryItems
                    If TypeOf EditTrovato Is RepositoryItemCheckEdit Then
                        Dim PtrEdit As RepositoryItemCheckEdit = TryCast(EditTrovato, RepositoryItemCheckEdit)
                        ' The flag reuses the first check editor whose checked value compares
                        ' equal to True. Otherwise it gets a new True/False editor.
                        If PtrEdit.ValueChecked = True Then
                            RigaData.Properties.RowEdit = PtrEdit
                            Presente = True
                            Exit For
                        End If
                    End If
                Next

                If Presente = False Then
                    Dim Rep As New RepositoryItemCheckEdit
                    Rep.NullStyle = StyleIndeterminate.Unchecked
                    Rep.ValueChecked = True
                    Rep.ValueUnchecked = False

                    VGridControl2.RepositoryItems.Add(Rep)
                    RigaData.Properties.RowEdit = Rep
                End If
                ' The flag always starts False on a rebuild.
                RigaData.Properties.Value = False
                category1.ChildRows.Add(RigaData)
                ParametriCampo.Add(RigaData)
            End If

            ' Text fields also get a character-count spinner and a barcode flag, placed after the
            ' shared text rows from the second Select.
            If _TipoCampoAttuale = CDati.TipoCampo.Testo Then

                'inserisco num caratteri
                Dim RigaNCaratteri As EditorRow = New EditorRow

                RigaNCaratteri.Properties.Caption = MMain.NT.TR("CHARNNUMBER")
                RigaNCaratteri.Height = 25
                RigaNCaratteri.Tag = "ncaratteri"

                Presente = False
                For Each EditTrovato In VGridControl2.RepositoryItems
                    If TypeOf EditTrovato Is RepositoryItemSpinEdit Then
                        Dim PtrEdit As RepositoryItemSpinEdit = TryCast(EditTrovato, RepositoryItemSpinEdit)
                        If PtrEdit.Tag = "##ncaratteri##" Then
                            RigaNCaratteri.Properties.RowEdit = PtrEdit
                            Presente = True
                            Exit For
                        End If
                    End If
                Next

                If Presente = False Then
                    Dim RepC2 As New RepositoryItemSpinEdit
                    ' The created spinner allows whole numbers only.
                    RepC2.Tag = "###ncaratteri##"
                    RepC2.IsFloatValue = False
                    RigaNCaratteri.Properties.RowEdit = RepC2
                End If

                RigaNCaratteri.Properties.Value = 0
                ' The count starts at 0 and is replaced by the CInt of a saved "NCAR" value when
                ' there is one.
                If Campo.Parametri.ContainsKey("NCAR") = True Then
                    RigaNCaratteri.Properties.Value = CInt(Campo.Parametri("NCAR"))
                End If
                category1.ChildRows.Add(RigaNCaratteri)
                ParametriCampo.Add(RigaNCaratteri)

                'BarraCodici
                RigaNCaratteri = New EditorRow
                ' The barcode flag reuses or creates a True/False check editor and always starts
                ' False.
                RigaNCaratteri.Properties.Caption = MMain.NT.TR("BARCODE")
                RigaNCaratteri.Height = 25
                RigaNCaratteri.Tag = "codicebarre"


                Presente = False
                For Each EditTrovato In VGridControl2.RepositoryItems
                    If TypeOf EditTrovato Is RepositoryItemCheckEdit Then
                        Dim PtrEdit As RepositoryItemCheckEdit = TryCast(EditTrovato, RepositoryItemCheckEdit)
                        If PtrEdit.ValueChecked = True Then
                            RigaNCaratteri.Properties.RowEdit = PtrEdit
                            Presente = True
                            Exit For
                        End If
                    End If
                Next

                If Presente = False Then
                    Dim Rep As New RepositoryItemCheckEdit
                    Rep.NullStyle = StyleIndeterminate.Unchecked
                    Rep.ValueChecked = True
                    Rep.ValueUnchecked = False
                    VGridControl2.RepositoryItems.Add(Rep)
                    RigaNCaratteri.Properties.RowEdit = Rep
                End If

                RigaNCaratteri.Properties.Value = False
                category1.ChildRows.Add(RigaNCaratteri)

                ' An empty category row is added after the barcode flag but never recorded in
                ' ParametriCampo. The next rebuild removes it only through the category Clear, not
                ' through the detach loop.
                Dim InputHelper As New CategoryRow()
                InputHelper.Properties.Caption = ""
                InputHelper.Height = 25
                category1.ChildRows.Add(InputHelper)


                ' The barcode row is recorded only here, after the helper row, so it is the last
                ' entry in ParametriCampo for text fields.
                ParametriCampo.Add(RigaNCaratteri)
            End If
        End Set
    End Property

End Class
