' Builds one row of a DevExpress vertical grid (VGridControl) for one field descriptor and
' attaches the editor that fits the field's type. A separator field becomes a non-focusable
' category row. Any other field becomes an editor row linked both ways to a CRigaVerticale
' controller, which records the grid, the row, the field, its editability and the owning detail.
' Most editor types are shared repository items, found again by their Tag and created only on
' first need. Date, tree and sub-table fields also get drop-down popups, stored in the class
' dictionaries BoxData, BoxAlbero and SottoTabelle under the key written into Controllo.Chiave.
Imports System.Drawing.Drawing2D
Imports TXTextControl
Imports Zenrerex.Public_Module
Imports DevExpress.XtraGrid
Imports DevExpress.XtraLayout.Utils
Imports DevExpress.XtraCharts.Native
Imports DevExpress.XtraEditors.DXErrorProvider
Imports DevExpress.Utils.Win
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports DevExpress.Utils.Paint
Imports DevExpress.XtraSpreadsheet.Model
Imports Zenrerex.DBDriver
Imports NCalc
Imports Newtonsoft.Json.Linq
Imports DevExpress.XtraCharts
Imports DevExpress.XtraEditors.Container
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraRichEdit
Imports DevExpress.Utils
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraVerticalGrid.Rows
Partial Class CDati

    ''' <summary>
    ''' Adds the row for Campo to Griglia and returns True on success. It returns False only when an
    ''' exception is caught, and then errore carries code E374. The early returns for list fields
    ''' whose Parametri is Nothing still report True, and those rows are left with the grid's
    ''' default editor. The method changes Campo in place: it replaces Campo.Controllo, and a
    ''' StatoDocumento field may also get a ValoreCampo. Call it once per field, in display order,
    ''' because each call appends a row to Griglia.Rows.
    ''' </summary>
    Public Function AggiungiRigaGriglia(
                                         Sistema As CSistema,
                                         Dettaglio As IDettaglio,
                                         Griglia As VGridControl,
                                         Campo As CCampoControllo,
                                         ByRef errore As CPocketSell.CErrore) As Boolean

        ' Clears any earlier result in the caller's error object, so a True return never comes
        ' with a stale error code.
        errore.Reset()

        Try
            ' Both branches below assign a row. The appearance and editor code after the If works
            ' on the BaseRow type, so it covers category rows and editor rows alike.
            Dim RigaCampo As BaseRow = Nothing

            ' A separator has no value to edit. It gets no controller, and the later Select Case
            ' has no branch for it, so the method only styles it and returns True.
            If Campo.TipoCampo = TipoCampo.Separatore Then
                ' Clears any controller left from an earlier build, so code that walks the fields
                ' can tell separators apart because their Controllo is Nothing.
                Campo.Controllo = Nothing

                RigaCampo = New CategoryRow

                ' The tooltip shows the field's internal name in square brackets, so a field named
                ' "qty" shows "[qty]" next to its translated caption.
                RigaCampo.Properties.ToolTip = "[" & Campo.NomeCampo & "]"

                RigaCampo.Height = 25

                RigaCampo.Properties.Caption = NT.TRD(Campo.EtichettaCampo)

                ' The user cannot focus a category row, so keyboard navigation skips section
                ' headers.
                RigaCampo.OptionsRow.AllowFocus = False

                Griglia.Rows.Add(RigaCampo)
            Else
                ' Every field that is not a separator gets an EditorRow. Its editor is chosen
                ' later by the Select Case on TipoCampo, and when no branch sets RowEdit the
                ' grid's default editor stays in place.
                RigaCampo = New EditorRow

                RigaCampo.Height = 25

                RigaCampo.Properties.ToolTip = "[" & Campo.NomeCampo & "]"

                RigaCampo.Properties.Caption = NT.TRD(Campo.EtichettaCampo)

                ' The row is added to the grid before the controller is created, so the
                ' controller's Riga and Griglia both refer to a row that is already in the grid.
                Griglia.Rows.Add(RigaCampo)

                ' CRigaVerticale links the grid row to the field. Campo.Controllo points to it and
                ' RigaCampo.Tag holds it, so handlers that receive only the row can get back to
                ' the field and its detail.
                Campo.Controllo = New CRigaVerticale

                CType(Campo.Controllo, CRigaVerticale).Griglia = Griglia

                Campo.Controllo.Campo = Campo
                RigaCampo.Tag = Campo.Controllo

                CType(Campo.Controllo, CRigaVerticale).Riga = RigaCampo
                Campo.Controllo.Obbligatorio = Campo.Obbligatorio

                ' An encrypted field is forced read-only when the system's ChiaveCifratura is
                ' empty. Otherwise editability is whatever NT.NPER returns for the field's
                ' Editabile setting.
                If Campo.Criptato And Sistema.ChiaveCifratura = "" Then
                    Campo.Controllo.Editabile = False
                Else
                    Campo.Controllo.Editabile = NT.NPER(Campo.Editabile, Sistema)
                End If

                ' Later branches read Controllo.Editabile to decide which buttons and text styles
                ' a new editor gets. These flags must therefore be set here, before the Select
                ' Case.
                Campo.Controllo.Visualizzabile = NT.NPER(Campo.Visualizzabile, Sistema)

                ' Gives the controller the detail's full field list and the detail itself, so the
                ' controller can reach sibling fields and the detail's members.
                Campo.Controllo.ElencoCampi = Dettaglio.ElencoCampi

                Campo.Controllo.Dettaglio = Dettaglio
            End If

            If IsNothing(RigaCampo) Then Return False

            ' Without these Use* flags DevExpress ignores the row's own colours and font and falls
            ' back to the grid's appearance.
            RigaCampo.Appearance.Options.UseForeColor = True

            RigaCampo.Appearance.Options.UseBackColor = True

            RigaCampo.Appearance.Options.UseFont = True

            ' The style keys CDT and CDS override the text and back colours through NT.COLORE. A
            ' field with neither key gets NT.ColoreTestoCampo and NT.ColoreSfondoCampo.
            If Campo.Stile.ContainsKey("CDT") Then
                RigaCampo.Appearance.ForeColor = NT.COLORE(Campo.Stile("CDT"))
            Else
                RigaCampo.Appearance.ForeColor = NT.ColoreTestoCampo
            End If

            If Campo.Stile.ContainsKey("CDS") Then
                RigaCampo.Appearance.BackColor = NT.COLORE(Campo.Stile("CDS"))
            Else
                RigaCampo.Appearance.BackColor = NT.ColoreSfondoCampo
            End If

            ' Unlike CDT and CDS, TF is read without a ContainsKey check. A value of 1 makes the
            ' row bold and 2 makes it italic, both in FontCampoMobile's face and size. Any other
            ' value keeps the grid's font.
            Select Case Campo.Stile.Item("TF")
                Case 1
                    'Grassetto
                    RigaCampo.Appearance.Font = New Font(FontCampoMobile.Name, FontCampoMobile.Size, FontStyle.Bold)
                Case 2
                    'Corsivo
                    RigaCampo.Appearance.Font = New Font(FontCampoMobile.Name, FontCampoMobile.Size, FontStyle.Italic)
            End Select

            ' Most branches below share one pattern. They scan Griglia.RepositoryItems for an
            ' editor of the right class with a marker Tag and reuse it. Only if none is found do
            ' they create, configure and register one, attaching handlers at that point. A shared
            ' editor therefore keeps the settings and handlers of the field that created it.
            Dim TrovatoBox As Boolean = False
            Select Case Campo.TipoCampo
                ' Image fields share one PictureEdit marked "##immagine##", shown zoomed and
                ' without its context menu.
                Case TipoCampo.Immagine

                    TrovatoBox = False
                    For Each Box1 In Griglia.RepositoryItems
                        If TypeOf Box1 Is RepositoryItemPictureEdit Then
                            Dim itemImage As RepositoryItemPictureEdit = CType(Box1, RepositoryItemPictureEdit)
                            If itemImage.Tag = "##immagine##" Then
                                RigaCampo.Properties.RowEdit = itemImage
                                TrovatoBox = True
                                Exit For
                            End If
                        End If
                    Next

                    If TrovatoBox = False Then
                        Dim itemImage As RepositoryItemPictureEdit = New RepositoryItemPictureEdit()
                        itemImage.Tag = "##immagine##"
                        Griglia.RepositoryItems.Add(itemImage)
                        itemImage.ShowMenu = False
                        itemImage.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
                        RigaCampo.Properties.RowEdit = itemImage
                    End If

                ' Signatures use the same PictureEdit setup as images but a separate "##firma##"
                ' instance. The marker tags keep the two field types from being matched to each
                ' other's editor.
                Case TipoCampo.Firma

                    TrovatoBox = False
                    For Each Box1 In Griglia.RepositoryItems
                        If TypeOf Box1 Is RepositoryItemPictureEdit Then
                            Dim itemImage As RepositoryItemPictureEdit = CType(Box1, RepositoryItemPictureEdit)
                            If itemImage.Tag = "##firma##" Then
                                RigaCampo.Properties.RowEdit = itemImage
                                TrovatoBox = True
                                Exit For
                            End If
                        End If
                    Next

                    If TrovatoBox = False Then
                        Dim itemImage As RepositoryItemPictureEdit = New RepositoryItemPictureEdit()
                        itemImage.Tag = "##firma##"
                        Griglia.RepositoryItems.Add(itemImage)
                        itemImage.ShowMenu = False
                        itemImage.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
                        RigaCampo.Properties.RowEdit = itemImage
                    End If
                ' Button fields show a hyperlink-style editor. Clicks go to BottoneSceltaPulsante,
                ' and value changes go to the detail's CambioValoreRepository.
                Case TipoCampo.Pulsante

                    'BOTTONE
                    TrovatoBox = False
                    For Each Box1 In Griglia.RepositoryItems
                        If TypeOf Box1 Is RepositoryItemHyperLinkEdit Then
                            Dim itemButton As RepositoryItemHyperLinkEdit = CType(Box1, RepositoryItemHyperLinkEdit)
                            If itemButton.Tag = "##pulsante##" Then
                                RigaCampo.Properties.RowEdit = itemButton
                                TrovatoBox = True
                                Exit For
                            End If
                        End If
                    Next

                    If TrovatoBox = False Then
                        Dim itemButton As RepositoryItemHyperLinkEdit = New RepositoryItemHyperLinkEdit()
                        itemButton.Tag = "##pulsante##"
                        itemButton.AllowMouseWheel = False
                        AddHandler itemButton.EditValueChanged, AddressOf Dettaglio.CambioValoreRepository
                        Griglia.RepositoryItems.Add(itemButton)
                        ' Copying the normal colours into the focused appearance keeps the link
                        ' looking the same when its row gets focus.
                        itemButton.AppearanceFocused.BackColor = itemButton.Appearance.BackColor
                        itemButton.AppearanceFocused.ForeColor = itemButton.Appearance.ForeColor
                        AddHandler itemButton.Click, AddressOf BottoneSceltaPulsante
                        RigaCampo.Properties.RowEdit = itemButton
                    End If
                    ' Runs on both the reuse path and the create path, so every button row shows
                    ' the text returned by NT.TR for "EXECUTE" as its value.
                    RigaCampo.Properties.Value = NT.TR("EXECUTE")
                ' Both integer sizes share one SpinEdit marked "##numerointero##". IsFloatValue
                ' False limits it to whole numbers, and AllowMouseWheel False stops scrolling the
                ' grid from changing the value.
                Case TipoCampo.NumeroIntero, TipoCampo.NumeroInteroBIG

                    TrovatoBox = False
                    For Each Box1 In Griglia.RepositoryItems
                        If TypeOf Box1 Is RepositoryItemSpinEdit Then
                            Dim itemText As RepositoryItemSpinEdit = CType(Box1, RepositoryItemSpinEdit)
                            If itemText.Tag = "##numerointero##" Then
                                RigaCampo.Properties.RowEdit = itemText
                                TrovatoBox = True
                                Exit For
                            End If
                        End If
                    Next

                    If TrovatoBox = False Then
                        Dim itemText As RepositoryItemSpinEdit = New RepositoryItemSpinEdit
                        itemText.Tag = "##numerointero##"
                        itemText.IsFloatValue = False
                        itemText.AllowMouseWheel = False
                        AddHandler itemText.EditValueChanged, AddressOf Dettaglio.CambioValoreRepository
                        Griglia.RepositoryItems.Add(itemText)
                        RigaCampo.Properties.RowEdit = itemText
                    End If
                ' The ND parameter sets both the decimal precision and the digit count in the
                ' percent mask, and the mask becomes part of the Tag. Example: ND 3 gives mask
                ' "P3" and tag "##P3##". Without ND the mask is "P" with precision 2.
                Case TipoCampo.Percentuale
                    'PERCENTUALE
                    Dim Maschera As String = "P"
                    Dim ND = 2
                    If Campo.Parametri.ContainsKey("ND") Then
                        ND = Campo.Parametri("ND")
                        Maschera = "P" & Campo.Parametri("ND").ToString
                        ' ND 0 is folded into the bare "P" mask, so it is looked up and created
                        ' under the tag "##P##".
                        If Maschera = "P0" Then Maschera = "P"
                    End If

                    TrovatoBox = False
                    For Each Box1 In Griglia.RepositoryItems
                        If TypeOf Box1 Is RepositoryItemCalcEdit Then
                            Dim itemText As RepositoryItemCalcEdit = CType(Box1, RepositoryItemCalcEdit)
                            ' This runs on every CalcEdit visited before a match, including those
                            ' made for number and currency fields, so each of them ends up with
                            ' mouse-wheel changes turned off.
                            itemText.AllowMouseWheel = False
                            If itemText.Tag = "##" & Maschera & "##" Then
                                RigaCampo.Properties.RowEdit = itemText
                                TrovatoBox = True
                                Exit For
                            End If
                        End If
                    Next

                    If TrovatoBox = False Then
                        Dim itemText As RepositoryItemCalcEdit = New RepositoryItemCalcEdit
                        itemText.Tag = "##" & Maschera & "##"
                        itemText.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
                        itemText.Mask.EditMask = Maschera
                        itemText.Mask.UseMaskAsDisplayFormat = True
                        ' Precision governs the calculator's rounding. The mask sets how many
                        ' digits are typed and displayed, because UseMaskAsDisplayFormat reuses it
                        ' for display.
                        itemText.Precision = ND
                        AddHandler itemText.EditValueChanged, AddressOf Dettaglio.CambioValoreRepository
                        Griglia.RepositoryItems.Add(itemText)
                        RigaCampo.Properties.RowEdit = itemText
                    End If

                ' Decimal numbers use the same CalcEdit pool as percentages but with an "n" mask.
                ' Example: ND 4 gives mask "n4" and tag "##n4##". Without ND the mask is "n2" and
                ' the precision 2.
                Case TipoCampo.NumeroVirgola
                    'NUMERO VIRGOLA
                    Dim Maschera As String = "n2"
                    Dim ND = 2
                    If Campo.Parametri.ContainsKey("ND") Then
                        Maschera = "n" & Campo.Parametri("ND").ToString
                        ND = Campo.Parametri("ND")
                    End If

                    TrovatoBox = False
                    For Each Box1 In Griglia.RepositoryItems
                        If TypeOf Box1 Is RepositoryItemCalcEdit Then
                            Dim itemText As RepositoryItemCalcEdit = CType(Box1, RepositoryItemCalcEdit)
                            itemText.AllowMouseWheel = False
                            If itemText.Tag = "##" & Maschera & "##" Then
                                RigaCampo.Properties.RowEdit = itemText
                                TrovatoBox = True
                                Exit For
                            End If
                        End If
                    Next

                    If TrovatoBox = False Then
                        Dim itemText As RepositoryItemCalcEdit = New RepositoryItemCalcEdit
                        itemText.Tag = "##" & Maschera & "##"
                        itemText.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
                        itemText.Mask.EditMask = Maschera
                        itemText.Mask.UseMaskAsDisplayFormat = True
                        itemText.Precision = ND
                        Griglia.RepositoryItems.Add(itemText)
                        AddHandler itemText.EditValueChanged, AddressOf Dettaglio.CambioValoreRepository
                        RigaCampo.Properties.RowEdit = itemText
                    End If

                    ' Gives every decimal row an initial value of 0.0 whether its editor was
                    ' reused or new.
                    RigaCampo.Properties.Value = 0.0

                ' Check fields store 1 when ticked and 0 when cleared. NullStyle Unchecked makes a
                ' null value show as an empty box rather than the indeterminate state.
                Case TipoCampo.Check

                    TrovatoBox = False
                    For Each Box1 In Griglia.RepositoryItems
                        ' No Tag is tested here. The first CheckEdit in the grid is reused and its
                        ' null style and 1/0 values are set again, so all check rows share one
                        ' editor.
                        If TypeOf Box1 Is RepositoryItemCheckEdit Then
                            Dim itemText As RepositoryItemCheckEdit = CType(Box1, RepositoryItemCheckEdit)
                            itemText.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked
                            itemText.ValueChecked = 1
                            itemText.ValueUnchecked = 0
                            RigaCampo.Properties.RowEdit = itemText
                            TrovatoBox = True
                            Exit For
                        End If
                    Next

                    If TrovatoBox = False Then
                        Dim itemText As RepositoryItemCheckEdit = New RepositoryItemCheckEdit

                        itemText.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked
                        itemText.ValueChecked = 1
                        itemText.ValueUnchecked = 0

                        AddHandler itemText.EditValueChanged, AddressOf Dettaglio.CambioValoreRepository
                        Griglia.RepositoryItems.Add(itemText)
                        RigaCampo.Properties.RowEdit = itemText
                    End If

                ' All colour rows share the first ColorEdit found, which is also matched without a
                ' Tag.
                Case TipoCampo.Colore

                    TrovatoBox = False
                    For Each Box1 In Griglia.RepositoryItems
                        If TypeOf Box1 Is RepositoryItemColorEdit Then
                            Dim itemText As RepositoryItemColorEdit = CType(Box1, RepositoryItemColorEdit)
                            RigaCampo.Properties.RowEdit = itemText
                            TrovatoBox = True
                            Exit For
                        End If
                    Next

                    If TrovatoBox = False Then
                        Dim itemText As RepositoryItemColorEdit = New RepositoryItemColorEdit
                        AddHandler itemText.EditValueChanged, AddressOf Dettaglio.CambioValoreRepository
                        ' StoreColorAsInteger makes the editor's value an integer colour value
                        ' instead of a Color structure.
                        itemText.StoreColorAsInteger = True
                        Griglia.RepositoryItems.Add(itemText)
                        RigaCampo.Properties.RowEdit = itemText
                    End If

                ' Multi-select list: a checked combo whose items come from the list named by
                ' Parametri("glist"). That name is also the Tag, so all fields using the same list
                ' share one editor.
                Case TipoCampo.ElencoCheck

                    ' Without parameters there is no list name to load. The row keeps the default
                    ' editor and the method reports success.
                    If IsNothing(Campo.Parametri) Then
                        Return True
                    End If

                    ' The controller's value list is rebuilt on every call. Both paths below fill
                    ' it, from the existing editor's items or from the database rows.
                    CType(Campo.Controllo, CRigaVerticale).listavalori = New List(Of CValoriElenco)

                    Dim nomelistino As String = Campo.Parametri("glist")

                    TrovatoBox = False
                    For Each Box1 In Griglia.RepositoryItems
                        If TypeOf Box1 Is RepositoryItemCheckedComboBoxEdit Then
                            Dim itemText As RepositoryItemCheckedComboBoxEdit = CType(Box1, RepositoryItemCheckedComboBoxEdit)
                            If itemText.Tag = nomelistino Then
                                RigaCampo.Properties.RowEdit = itemText
                                ' On reuse, each value is rebuilt from the checked items already
                                ' loaded, with the description taken from NT.TRD of that value. No
                                ' second database read is made.
                                For Each v As DevExpress.XtraEditors.Controls.CheckedListBoxItem In itemText.Items
                                    CType(Campo.Controllo, CRigaVerticale).listavalori.Add(New CValoriElenco With {.Valore = v.Value.ToString, .Descrizione = NT.TRD(v.Value.ToString)})
                                Next
                                TrovatoBox = True
                                Exit For
                            End If
                        End If
                    Next

                    If TrovatoBox = False Then
                        Dim itemText As RepositoryItemCheckedComboBoxEdit = New RepositoryItemCheckedComboBoxEdit
                        itemText.Tag = nomelistino

                        ' The drop-down button is added only when the field that creates the
                        ' editor is editable. Later fields sharing the same list name get whatever
                        ' that first field decided.
                        If Campo.Controllo.Editabile Then
                            Dim myButton As DevExpress.XtraEditors.Controls.EditorButton = New DevExpress.XtraEditors.Controls.EditorButton
                            myButton.Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Combo
                            itemText.Buttons.Add(myButton)
                        End If

                        itemText.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
                        Griglia.RepositoryItems.Add(itemText)

                        AddHandler itemText.EditValueChanged, AddressOf Dettaglio.CambioValoreRepository
                        AddHandler itemText.ButtonPressed, AddressOf Dettaglio.BottoneElenco
                        RigaCampo.Properties.RowEdit = itemText

                        ' errore is passed ByRef to RecuperaElenco, and this method does not test
                        ' it afterwards. Its return value therefore still depends only on
                        ' exceptions. Each row's "v" entry becomes both a checked item and a
                        ' controller value.
                        Dim dt = MMain.DB.RecuperaElenco(Campo.Parametri("glist"), NT.Sistema, errore)


                        For Each r As Dictionary(Of String, Object) In dt

                            CType(Campo.Controllo, CRigaVerticale).listavalori.Add(New CValoriElenco With {.Valore = r("v").ToString, .Descrizione = NT.TRD(r("v").ToString)})

                            itemText.Items.Add(r("v").ToString)

                        Next

                    End If

                ' The user list is one shared combo marked "#elencoutenti#". Typing is disabled,
                ' so only listed entries can be picked.
                Case TipoCampo.ElencoUtenti

                    'ELENCO UTENTI
                    TrovatoBox = False
                    For Each Box1 In Griglia.RepositoryItems
                        If TypeOf Box1 Is RepositoryItemComboBox Then
                            Dim itemText As RepositoryItemComboBox = CType(Box1, RepositoryItemComboBox)
                            If itemText.Tag = "#elencoutenti#" Then
                                RigaCampo.Properties.RowEdit = itemText
                                TrovatoBox = True
                                Exit For
                            End If
                        End If
                    Next

                    If TrovatoBox = False Then
                        Dim itemText As RepositoryItemComboBox = New RepositoryItemComboBox
                        itemText.Tag = "#elencoutenti#"
                        itemText.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
                        Griglia.RepositoryItems.Add(itemText)
                        AddHandler itemText.EditValueChanged, AddressOf Dettaglio.CambioValoreRepository
                        RigaCampo.Properties.RowEdit = itemText

                        ' Items are ordered by the ListaUtenti keys, but each added item is the
                        ' value stored under that key. Example: keys "b"→"Anna" and "a"→"Zeno"
                        ' list "Zeno" before "Anna".
                        Dim lista = New List(Of String)(Sistema.ListaUtenti.Keys)
                        lista.Sort()
                        For Each i In lista
                            itemText.Items.Add(Sistema.ListaUtenti.Item(i))
                        Next

                    End If

                ' A single-choice list follows the ElencoCheck scheme: a shared combo tagged with
                ' the list name, and a drop-down button only when the creating field is editable.
                ' It keeps no controller value list.
                Case TipoCampo.Elenco
                    If IsNothing(Campo.Parametri) Then
                        Return True
                    End If


                    Dim nomelistino As String = Campo.Parametri("glist")

                    TrovatoBox = False
                    For Each Box1 In Griglia.RepositoryItems
                        If TypeOf Box1 Is RepositoryItemComboBox Then

                            Dim itemText As RepositoryItemComboBox = CType(Box1, RepositoryItemComboBox)
                            If itemText.Tag = nomelistino Then
                                RigaCampo.Properties.RowEdit = itemText
                                TrovatoBox = True
                                Exit For
                            End If
                        End If
                    Next

                    If TrovatoBox = False Then
                        Dim itemText As RepositoryItemComboBox = New RepositoryItemComboBox
                        itemText.Tag = nomelistino

                        If Campo.Controllo.Editabile Then
                            Dim myButton As DevExpress.XtraEditors.Controls.EditorButton = New DevExpress.XtraEditors.Controls.EditorButton
                            myButton.Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Combo
                            itemText.Buttons.Add(myButton)
                        End If

                        itemText.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
                        Griglia.RepositoryItems.Add(itemText)
                        AddHandler itemText.EditValueChanged, AddressOf Dettaglio.CambioValoreRepository
                        AddHandler itemText.ButtonPressed, AddressOf Dettaglio.BottoneElenco
                        RigaCampo.Properties.RowEdit = itemText

                        Dim dt = MMain.DB.RecuperaElenco(Campo.Parametri("glist"), NT.Sistema, errore)

                        For Each r As Dictionary(Of String, Object) In dt
                            ' The combo holds CValoriElenco objects rather than plain strings,
                            ' with the raw "v" as Valore and the NT.TRD result as Descrizione.
                            itemText.Items.Add(New CValoriElenco With {.Valore = r("v").ToString, .Descrizione = NT.TRD(r("v").ToString)})
                        Next

                    End If

                ' Date, time and date-time fields use a button editor with a date mask, plus a
                ' drop-down calendar control of their own.
                Case TipoCampo.Data

                    Dim formato As String = "d"

                    ' Mapping: data/date becomes "d", ora/time becomes "t", dataora becomes "g",
                    ' and any other dtype becomes "t". Without a dtype key the format is "d".
                    If Campo.Stile.ContainsKey("dtype") Then
                        formato = Campo.Stile("dtype")
                        Select Case formato
                            Case "data", "date"
                                formato = "d"
                            Case "ora", "time"
                                formato = "t"
                            Case "dataora"
                                formato = "g"
                            Case Else
                                formato = "t"
                        End Select
                    End If

                    ' The editor is never shared. A fresh GUID Tag gives each date field its own
                    ' editor and its own calendar, so the lookup loop used elsewhere is not
                    ' needed.
                    Dim itemText As RepositoryItemButtonEdit = New RepositoryItemButtonEdit
                    itemText.Tag = Guid.NewGuid().ToString
                    ' The editor's default button is removed, so a Delete button tagged "0" is its
                    ' only button.
                    itemText.Buttons.Clear()

                    Dim myButton2 As DevExpress.XtraEditors.Controls.EditorButton = New DevExpress.XtraEditors.Controls.EditorButton
                    myButton2.Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Delete
                    myButton2.Tag = "0"

                    itemText.Buttons.Add(myButton2)

                    itemText.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.DateTime
                    itemText.Mask.EditMask = formato

                    ' Controllo.Chiave and the BoxData key both equal this Tag. That shared value
                    ' is what links the row's controller to its calendar popup.
                    Campo.Controllo.Chiave = itemText.Tag

                    ' The calendar receives the field and the mapped format ("d", "t" or "g"). Its
                    ' parent, table and current-row links are set to Nothing because it lives in a
                    ' grid row and not in a table.
                    Dim calendario As CBoxData = New CBoxData
                    calendario.Campo = Campo
                    Dim box1 As New System.Windows.Forms.ToolStripDropDown
                    calendario.Contenitore = box1
                    calendario.TipoCalendario = formato
                    calendario.ControlloPadre = Nothing
                    calendario.TabellaPadre = Nothing
                    calendario.RigaAttuale = Nothing
                    ' A ToolStripControlHost wraps the calendar control so it can sit inside the
                    ' ToolStripDropDown used as its popup container.
                    Dim boxCont As New System.Windows.Forms.ToolStripControlHost(calendario)
                    box1.Items.Add(boxCont)

                    AddHandler itemText.ButtonClick, AddressOf BottoneSceltaData

                    AddHandler itemText.EditValueChanged, AddressOf Dettaglio.CambioValoreRepository

                    Griglia.RepositoryItems.Add(itemText)
                    RigaCampo.Properties.RowEdit = itemText
                    RigaCampo.Properties.RowEdit.DisplayFormat.FormatType = FormatType.DateTime
                    RigaCampo.Properties.RowEdit.DisplayFormat.FormatString = formato

                    ' The GUID Tag is new on every call, so this Add never meets an existing key.
                    BoxData.Add(itemText.Tag, calendario)

                ' Tree fields pair a read-only button editor with a CBoxAlbero popup.
                Case TipoCampo.Albero

                    Dim itemText As RepositoryItemButtonEdit = New RepositoryItemButtonEdit
                    ' The Tag is the field's GGUID followed by "G". Building the same field again
                    ' therefore gives the same key, so its tree popup can be found again.
                    itemText.Tag = Campo.GGUID & "G"
                    Campo.Controllo.Chiave = itemText.Tag
                    itemText.Buttons.Clear()

                    itemText.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor

                    Dim myButton2 As DevExpress.XtraEditors.Controls.EditorButton = New DevExpress.XtraEditors.Controls.EditorButton
                    myButton2.Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Delete
                    myButton2.Tag = "0"

                    itemText.Buttons.Add(myButton2)

                    ' The tree popup is built and loaded only once per key. A repeated build of
                    ' the same field reuses the popup already in BoxAlbero.
                    If Not BoxAlbero.ContainsKey(itemText.Tag) Then
                        Dim box As CBoxAlbero
                        box = New CBoxAlbero
                        ' A NullReferenceException from a Parametri of Nothing here would be
                        ' caught below and returned as E374. The tree is loaded only when a TREE
                        ' parameter is present.
                        If Campo.Parametri.ContainsKey("TREE") Then
                            box.CaricaAlbero(Campo.Parametri("TREE"), errore)
                        End If

                        box.Campo = Campo

                        Dim box1 As New System.Windows.Forms.ToolStripDropDown
                        box.Contenitore = box1

                        box.ControlloPadre = Nothing
                        box.TabellaPadre = Nothing
                        box.RigaAttuale = Nothing

                        Dim box2 As New System.Windows.Forms.ToolStripControlHost(box)
                        box1.Items.Add(box2)
                        BoxAlbero.Add(itemText.Tag, box)
                    End If

                    AddHandler itemText.ButtonClick, AddressOf BottoneSceltaAlbero
                    AddHandler itemText.EditValueChanged, AddressOf Dettaglio.CambioValoreRepository

                    ' Unlike the popup, the button editor is created and registered again on every
                    ' call for this field.
                    Griglia.RepositoryItems.Add(itemText)
                    RigaCampo.Properties.RowEdit = itemText

                ' Sub-table fields get an editor only when the field is editable. Read-only
                ' sub-table rows keep the grid's default editor and get no popup.
                Case TipoCampo.SottoTabella

                    If Campo.Controllo.Editabile Then

                        Dim itemText As RepositoryItemButtonEdit = New RepositoryItemButtonEdit
                        itemText.Buttons.Clear()

                        ' The button order is fixed: index 0 is Delete (tag "0"), index 1 is Combo
                        ' (tag "1") and index 2 is OK (tag "2"). The visibility rules below refer
                        ' to them by those indexes.
                        Dim myButton2 As DevExpress.XtraEditors.Controls.EditorButton = New DevExpress.XtraEditors.Controls.EditorButton
                        myButton2.Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Delete
                        myButton2.Tag = "0"
                        itemText.Buttons.Add(myButton2)

                        Dim myButton1 As DevExpress.XtraEditors.Controls.EditorButton = New DevExpress.XtraEditors.Controls.EditorButton
                        myButton1.Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Combo
                        myButton1.Tag = "1"
                        itemText.Buttons.Add(myButton1)

                        Dim myButton As DevExpress.XtraEditors.Controls.EditorButton = New DevExpress.XtraEditors.Controls.EditorButton
                        myButton.Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.OK
                        myButton.Tag = "2"
                        itemText.Buttons.Add(myButton)

                        itemText.Tag = Campo.GGUID & "G"
                        Campo.Controllo.Chiave = itemText.Tag

                        ' Like the tree popup, the sub-table popup is created once per GGUID-based
                        ' key and kept in SottoTabelle. It also gets a reference to the detail.
                        If Not SottoTabelle.ContainsKey(itemText.Tag) Then
                            Dim box As CBOXSottoTabella = New CBOXSottoTabella
                            box.Campo = Campo

                            Dim box1 As New System.Windows.Forms.ToolStripDropDown
                            box.Contenitore = box1

                            box.ControlloPadre = Nothing
                            box.TabellaPadre = Nothing
                            box.Dettaglio = Dettaglio

                            Dim box2 As New System.Windows.Forms.ToolStripControlHost(box)
                            box1.Items.Add(box2)
                            SottoTabelle.Add(itemText.Tag, box)
                        End If

                        ' This editor listens to EditValueChanging rather than EditValueChanged,
                        ' and its button clicks go to BottoneRigaSottoTabella.
                        AddHandler itemText.EditValueChanging, AddressOf CambiamentoRigaSottoTabella
                        AddHandler itemText.ButtonClick, AddressOf BottoneRigaSottoTabella

                        itemText.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor

                        ' Button visibility follows the table definition named by the ntab
                        ' parameter. When Parametri is Nothing, all three buttons stay visible.
                        If Not IsNothing(Campo.Parametri) Then

                            If Campo.Parametri.ContainsKey("ntab") Then
                                Dim ctbdb = MMain.DB.CreaCTabellaDB(NT.Sistema, Campo.Parametri("ntab"))
                                If Not IsNothing(ctbdb) Then

                                    ' A table that NT.NPER says is not editable loses only the OK
                                    ' button. A table that is not viewable loses all three
                                    ' buttons.
                                    If NT.NPER(ctbdb.Editabile) = False Then
                                        itemText.Buttons.Item(2).Visible = False
                                    End If
                                    If NT.NPER(ctbdb.Visualizzabile) = False Then
                                        itemText.Buttons.Item(0).Visible = False
                                        itemText.Buttons.Item(1).Visible = False
                                        itemText.Buttons.Item(2).Visible = False
                                    End If
                                Else
                                    ' When CreaCTabellaDB returns Nothing no table definition is
                                    ' available, so every button is hidden.
                                    itemText.Buttons.Item(0).Visible = False
                                    itemText.Buttons.Item(1).Visible = False
                                    itemText.Buttons.Item(2).Visible = False
                                End If
                            Else
                                ' Without an ntab parameter there is no table to check, so every
                                ' button is hidden.
                                itemText.Buttons.Item(0).Visible = False
                                itemText.Buttons.Item(1).Visible = False
                                itemText.Buttons.Item(2).Visible = False
                            End If

                        End If

                        Griglia.RepositoryItems.Add(itemText)

                        RigaCampo.Properties.RowEdit = itemText

                    End If

                ' E-mail fields share one button editor marked "##email##". Its button calls
                ' BottoneInvioMail.
                Case TipoCampo.Email
                    TrovatoBox = False
                    For Each Box1 In Griglia.RepositoryItems
                        If TypeOf Box1 Is RepositoryItemButtonEdit Then
                            Dim itemText As RepositoryItemButtonEdit = CType(Box1, RepositoryItemButtonEdit)
                            If itemText.Tag = "##email##" Then
                                RigaCampo.Properties.RowEdit = itemText
                                TrovatoBox = True
                                Exit For
                            End If
                        End If
                    Next

                    If TrovatoBox = False Then
                        Dim itemText As RepositoryItemButtonEdit = New RepositoryItemButtonEdit
                        itemText.Tag = "##email##"
                        ' A new RepositoryItemButtonEdit comes with one default button. Its index
                        ' 0 is turned into a glyph button showing the mail icon.
                        itemText.Buttons(0).Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph
                        itemText.Buttons(0).Image = My.Resources.Resources.mail10

                        ' Whether text can be typed is decided once, by the field that creates the
                        ' shared editor. Later e-mail fields reuse that choice.
                        If Campo.Controllo.Editabile Then
                            itemText.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
                        Else
                            itemText.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
                        End If

                        AddHandler itemText.ButtonClick, AddressOf BottoneInvioMail
                        AddHandler itemText.EditValueChanged, AddressOf Dettaglio.CambioValoreRepository
                        Griglia.RepositoryItems.Add(itemText)
                        RigaCampo.Properties.RowEdit = itemText
                    End If

                ' Links follow the e-mail pattern with the marker "##link##", the rete16 icon and
                ' BottoneURL as the click handler.
                Case TipoCampo.Link

                    'BOTTONE
                    TrovatoBox = False
                    For Each Box1 In Griglia.RepositoryItems
                        If TypeOf Box1 Is RepositoryItemButtonEdit Then
                            Dim itemText As RepositoryItemButtonEdit = CType(Box1, RepositoryItemButtonEdit)
                            If itemText.Tag = "##link##" Then
                                RigaCampo.Properties.RowEdit = itemText
                                TrovatoBox = True
                                Exit For
                            End If
                        End If
                    Next

                    If TrovatoBox = False Then
                        Dim itemText As RepositoryItemButtonEdit = New RepositoryItemButtonEdit
                        itemText.Tag = "##link##"
                        itemText.Buttons(0).Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph
                        itemText.Buttons(0).Image = My.Resources.Resources.rete16

                        If Campo.Controllo.Editabile Then
                            itemText.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
                        Else
                            itemText.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
                        End If

                        AddHandler itemText.ButtonClick, AddressOf BottoneURL
                        AddHandler itemText.EditValueChanged, AddressOf Dettaglio.CambioValoreRepository
                        Griglia.RepositoryItems.Add(itemText)
                        RigaCampo.Properties.RowEdit = itemText
                    End If

                ' The allocator list is one shared read-only combo marked "##ripartitori##",
                ' filled once when it is created.
                Case TipoCampo.RipartitoreValore

                    TrovatoBox = False
                    For Each Box1 In Griglia.RepositoryItems
                        If TypeOf Box1 Is RepositoryItemComboBox Then
                            Dim itemText As RepositoryItemComboBox = CType(Box1, RepositoryItemComboBox)
                            If itemText.Tag = "##ripartitori##" Then
                                RigaCampo.Properties.RowEdit = itemText
                                TrovatoBox = True
                                Exit For
                            End If
                        End If
                    Next

                    If TrovatoBox = False Then
                        Dim itemText As RepositoryItemComboBox = New RepositoryItemComboBox
                        itemText.Tag = "##ripartitori##"
                        itemText.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
                        AddHandler itemText.EditValueChanged, AddressOf Dettaglio.CambioValoreRepository
                        Griglia.RepositoryItems.Add(itemText)
                        RigaCampo.Properties.RowEdit = itemText

                        ' Loads the allocator names whose eli is 0, in name order. Each name
                        ' becomes the Valore of an item, and its NT.TRD form becomes the
                        ' Descrizione.
                        Dim tabella = Sistema.Tabella("SELECT allocatorname FROM so_allocators WHERE eli=0 ORDER BY allocatorname")

                        For Each r As DataRow In tabella.Rows
                            Dim v As New CValoriElenco
                            v.Valore = r("allocatorname")
                            v.Descrizione = NT.TRD(r("allocatorname"))
                            itemText.Items.Add(v)
                        Next

                    End If

                ' Geographic-position fields follow the e-mail pattern with the marker
                ' "##posizionegeografica##", the mondo10 icon and BottonePosizioneGeografica.
                Case TipoCampo.PosizioneGeografica

                    'BOTTONE
                    TrovatoBox = False
                    For Each Box1 In Griglia.RepositoryItems
                        If TypeOf Box1 Is RepositoryItemButtonEdit Then
                            Dim itemText As RepositoryItemButtonEdit = CType(Box1, RepositoryItemButtonEdit)
                            If itemText.Tag = "##posizionegeografica##" Then
                                RigaCampo.Properties.RowEdit = itemText
                                TrovatoBox = True
                                Exit For
                            End If
                        End If
                    Next

                    If TrovatoBox = False Then
                        Dim itemText As RepositoryItemButtonEdit = New RepositoryItemButtonEdit
                        itemText.Tag = "##posizionegeografica##"
                        itemText.Buttons(0).Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph
                        itemText.Buttons(0).Image = My.Resources.Resources.mondo10

                        If Campo.Controllo.Editabile Then
                            itemText.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
                        Else
                            itemText.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
                        End If

                        AddHandler itemText.ButtonClick, AddressOf BottonePosizioneGeografica
                        AddHandler itemText.EditValueChanged, AddressOf Dettaglio.CambioValoreRepository
                        Griglia.RepositoryItems.Add(itemText)
                        RigaCampo.Properties.RowEdit = itemText
                    End If

                ' Text fields get a length-limited editor only when they are editable and NCAR is
                ' above 0. Otherwise the row keeps the grid's default editor and has no length
                ' limit.
                Case TipoCampo.Testo

                    If Campo.Controllo.Editabile Then
                        If Campo.Parametri.ContainsKey("NCAR") Then
                            If Campo.Parametri("NCAR") > 0 Then
                                TrovatoBox = False
                                For Each Box1 In Griglia.RepositoryItems
                                    ' TypeOf also matches editors derived from
                                    ' RepositoryItemTextEdit, so the match below rests on
                                    ' MaxLength alone.
                                    If TypeOf Box1 Is RepositoryItemTextEdit Then
                                        Dim itemText As RepositoryItemTextEdit = CType(Box1, RepositoryItemTextEdit)
                                        ' Editors are shared by maximum length rather than by Tag.
                                        ' Example: two editable fields with NCAR 50 use one editor
                                        ' whose MaxLength is 50.
                                        If itemText.MaxLength = Campo.Parametri("NCAR") Then
                                            RigaCampo.Properties.RowEdit = itemText
                                            TrovatoBox = True
                                            Exit For
                                        End If
                                    End If
                                Next

                                If TrovatoBox = False Then
                                    Dim itemText As RepositoryItemTextEdit = New RepositoryItemTextEdit
                                    AddHandler itemText.EditValueChanged, AddressOf Dettaglio.CambioValoreRepository
                                    itemText.MaxLength = Campo.Parametri("NCAR")
                                    Griglia.RepositoryItems.Add(itemText)
                                    RigaCampo.Properties.RowEdit = itemText
                                End If
                            End If
                        End If
                    End If

                ' State lists use an image combo. Each state shows a coloured square taken from
                ' the shared image list FM.ElencoImmagini, and all fields using the same glist
                ' name share the editor.
                Case TipoCampo.ElencoStati

                    If IsNothing(Campo.Parametri) Then
                        Return True
                    End If

                    Dim nomelistino As String = Campo.Parametri("glist")

                    TrovatoBox = False
                    For Each Box1 In Griglia.RepositoryItems
                        If TypeOf Box1 Is RepositoryItemImageComboBox Then
                            Dim itemText As RepositoryItemImageComboBox = CType(Box1, RepositoryItemImageComboBox)
                            If itemText.Tag = nomelistino Then
                                RigaCampo.Properties.RowEdit = itemText
                                TrovatoBox = True
                                Exit For
                            End If
                        End If
                    Next

                    If TrovatoBox = False Then
                        Dim itemText As RepositoryItemImageComboBox = New RepositoryItemImageComboBox
                        itemText.Tag = nomelistino

                        If Campo.Controllo.Editabile Then
                            Dim myButton As DevExpress.XtraEditors.Controls.EditorButton = New DevExpress.XtraEditors.Controls.EditorButton
                            myButton.Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Combo
                            itemText.Buttons.Add(myButton)
                        End If

                        Griglia.RepositoryItems.Add(itemText)
                        AddHandler itemText.EditValueChanged, AddressOf Dettaglio.CambioValoreRepository
                        AddHandler itemText.ButtonPressed, AddressOf Dettaglio.BottoneElenco
                        RigaCampo.Properties.RowEdit = itemText

                        itemText.LargeImages = FM.ElencoImmagini
                        itemText.SmallImages = FM.ElencoImmagini

                        itemText.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor

                        Dim dt As List(Of Dictionary(Of String, Object)) = MMain.DB.RecuperaElenco(Campo.Parametri("glist"), NT.Sistema, errore)

                        For Each r As Dictionary(Of String, Object) In dt

                            ' The image key has the form table|field|value. Example: table "ord",
                            ' field "st" and value "open" give "ord|st|open", so equal values in
                            ' different fields keep separate colours.
                            Dim chiave As String = Campo.NomeTabella & "|" & Campo.NomeCampo & "|" & r("v").ToString
                            Dim x As Integer = -1
                            Dim i = 0
                            ' Finds the key's position among the image list keys. When the loop
                            ' ends, i equals the number of keys, which is the index the next added
                            ' image will get.
                            For Each c As String In FM.ElencoImmagini.Images.Keys
                                If c = chiave Then
                                    x = i
                                End If
                                i = i + 1
                            Next

                            Dim item As ImageComboBoxItem = New ImageComboBoxItem
                            item.Value = r("v").ToString
                            Dim coloreCorrente As Color = NT.COLORE(r("c"))

                            ' When no image exists for the key, a 16×16 bitmap is painted in the
                            ' colour from the row's "c" entry and stored under the key. Example:
                            ' with 7 images already, the new one gets index 7.
                            If x = -1 Then
                                Dim bmp = New Bitmap(16, 16)
                                Using g = Graphics.FromImage(bmp), asb = New SolidBrush(coloreCorrente)
                                    ' The rectangle starts at (1,1), so the top row and left
                                    ' column of pixels stay unpainted and the right and bottom
                                    ' edges are cut off by the bitmap size.
                                    g.FillRectangle(asb, 1, 1, 16, 16)
                                End Using
                                FM.ElencoImmagini.AddImage(bmp, chiave)
                                item.ImageIndex = i
                            Else
                                item.ImageIndex = x
                            End If
                            item.Description = NT.TRD(r("v").ToString)
                            itemText.Items.Add(item)
                        Next

                    End If
                Case TipoCampo.ContatoreGlobale, TipoCampo.Telefono

                    TrovatoBox = False
                    For Each Box1 In Griglia.RepositoryItems
                        If TypeOf Box1 Is RepositoryItemTextEdit Then
                            Dim itemText As RepositoryItemTextEdit = CType(Box1, RepositoryItemTextEdit)
                            If itemText.Tag = "##testo##" Then
                                RigaCampo.Properties.RowEdit = itemText
                                TrovatoBox = True
                                Exit For
                            End If
                        End If
                    Next

                    If TrovatoBox = False Then
                        Dim itemText As RepositoryItemTextEdit = New RepositoryItemTextEdit
                        itemText.Tag = "##testo##"

                        AddHandler itemText.EditValueChanged, AddressOf Dettaglio.CambioValoreRepository
                        Griglia.RepositoryItems.Add(itemText)
                        RigaCampo.Properties.RowEdit = itemText
                    End If

                Case TipoCampo.Nota

                    TrovatoBox = False
                    For Each Box1 In Griglia.RepositoryItems
                        If TypeOf Box1 Is RepositoryItemMemoExEdit Then
                            Dim itemText As RepositoryItemMemoExEdit = CType(Box1, RepositoryItemMemoExEdit)
                            If itemText.Tag = "##nota##" Then
                                RigaCampo.Properties.RowEdit = itemText
                                TrovatoBox = True
                                Exit For
                            End If
                        End If
                    Next

                    If TrovatoBox = False Then

                        Dim itemText As RepositoryItemMemoExEdit = New RepositoryItemMemoExEdit
                        itemText.Tag = "##nota##"
                        itemText.ShowIcon = False
                        AddHandler itemText.EditValueChanged, AddressOf Dettaglio.CambioValoreRepository
                        Griglia.RepositoryItems.Add(itemText)
                        RigaCampo.Properties.RowEdit = itemText
                    End If

                ' Document states come from a JSON array in Parametri("state") rather than from a
                ' database list. Each element supplies statename, statecolor and def.
                Case TipoCampo.StatoDocumento

                    If IsNothing(Campo.Parametri) Then
                        Return True
                    End If

                    ' The Tag is the field's GGUID, so only rebuilds of this same field reuse the
                    ' editor.
                    Dim nomelistino As String = Campo.GGUID

                    TrovatoBox = False
                    For Each Box1 In Griglia.RepositoryItems
                        If TypeOf Box1 Is RepositoryItemImageComboBox Then
                            Dim itemText As RepositoryItemImageComboBox = CType(Box1, RepositoryItemImageComboBox)
                            If itemText.Tag = nomelistino Then
                                RigaCampo.Properties.RowEdit = itemText
                                TrovatoBox = True
                                Exit For
                            End If
                        End If
                    Next

                    If TrovatoBox = False Then
                        Dim itemText As RepositoryItemImageComboBox = New RepositoryItemImageComboBox
                        itemText.Tag = nomelistino

                        Griglia.RepositoryItems.Add(itemText)
                        RigaCampo.Properties.RowEdit = itemText

                        itemText.LargeImages = FM.ElencoImmagini
                        itemText.SmallImages = FM.ElencoImmagini

                        AddHandler itemText.EditValueChanged, AddressOf Dettaglio.CambioValoreRepository

                        ' With an empty Parametri the combo stays empty, and neither the row value
                        ' nor ValoreCampo is set.
                        If Campo.Parametri.Count > 0 Then
                            ' Each element supplies statename as the value and translated
                            ' description, statecolor as an integer passed to NT.COLORE, and def
                            ' for the default flag. Colour squares use the same table|field|value
                            ' keys as state lists.
                            Dim clist As JArray = CType(Campo.Parametri("state"), JArray)
                            Dim i As Integer = 0
                            Dim x As Integer = -1
                            Dim statodefault As String = ""

                            For Each r As JObject In clist

                                Dim chiave As String = Campo.NomeTabella & "|" & Campo.NomeCampo & "|" & r("statename").ToString
                                i = 0
                                x = -1
                                For Each c As String In FM.ElencoImmagini.Images.Keys
                                    If c = chiave Then
                                        x = i
                                    End If
                                    i = i + 1
                                Next

                                Dim item As ImageComboBoxItem = New ImageComboBoxItem
                                item.Value = r("statename").ToString
                                Dim coloreCorrente As Color = NT.COLORE(CInt(r("statecolor")))

                                If x = -1 Then
                                    Dim bmp = New Bitmap(16, 16)
                                    Using g = Graphics.FromImage(bmp), asb = New SolidBrush(coloreCorrente)
                                        g.FillRectangle(asb, 1, 1, 16, 16)
                                    End Using
                                    FM.ElencoImmagini.AddImage(bmp, chiave)
                                    item.ImageIndex = i
                                Else
                                    item.ImageIndex = x
                                End If
                                item.Description = NT.TRD(r("statename").ToString)
                                itemText.Items.Add(item)

                                ' If several states have def 1, the last one wins. If none has it,
                                ' the default stays an empty string.
                                If r("def").ToObject(Of Integer)() = 1 Then
                                    statodefault = r("statename").ToString
                                End If

                            Next
                            ' Sets the default state on both the row and the field. This happens
                            ' only when the editor is created, not when it is reused.
                            RigaCampo.Properties.Value = statodefault
                            Campo.ValoreCampo = statodefault
                        End If
                    End If
                ' Currency fields use a CalcEdit whose Tag combines the culture name and the mask.
                Case TipoCampo.Valuta

                    Dim Maschera As String = "c2"
                    Dim ND = 2
                    If Campo.Parametri.ContainsKey("ND") Then
                        Maschera = "c" & Campo.Parametri("ND").ToString
                        ND = Campo.Parametri("ND")
                    End If

                    ' CU1 gives the culture name for currency formatting. Example: CU1 "en-US"
                    ' with ND 3 gives mask "c3" and tag "##en-USc3##", and without either
                    ' parameter the tag is "##it-ITc2##".
                    Dim Valuta As String = "it-IT"
                    If Campo.Parametri.ContainsKey("CU1") Then
                        Valuta = Campo.Parametri("CU1")
                    End If

                    TrovatoBox = False
                    For Each Box1 In Griglia.RepositoryItems
                        If TypeOf Box1 Is RepositoryItemCalcEdit Then
                            Dim itemText As RepositoryItemCalcEdit = CType(Box1, RepositoryItemCalcEdit)
                            itemText.AllowMouseWheel = False
                            If itemText.Tag = "##" & Valuta & Maschera & "##" Then
                                RigaCampo.Properties.RowEdit = itemText
                                TrovatoBox = True
                                Exit For
                            End If
                        End If
                    Next

                    If TrovatoBox = False Then
                        Dim itemText As RepositoryItemCalcEdit = New RepositoryItemCalcEdit
                        itemText.Tag = "##" & Valuta & Maschera & "##"
                        ' Unlike the percent and decimal editors, no edit mask is set here. Only
                        ' the precision comes from ND.
                        itemText.Precision = ND
                        Griglia.RepositoryItems.Add(itemText)
                        AddHandler itemText.EditValueChanged, AddressOf Dettaglio.CambioValoreRepository
                        RigaCampo.Properties.RowEdit = itemText
                    End If

                    RigaCampo.Properties.Value = 0.0

                    ' The display format is applied on every call, including when the editor is
                    ' reused. Because the Tag encodes both culture and mask, a reused editor gets
                    ' the same values again.
                    RigaCampo.Properties.RowEdit.DisplayFormat.FormatType = FormatType.Custom

                    ' A name in CU1 that is not a valid culture makes this constructor throw,
                    ' which the Catch below returns as E374.
                    RigaCampo.Properties.RowEdit.DisplayFormat.Format = New System.Globalization.CultureInfo(Valuta)

                    RigaCampo.Properties.RowEdit.DisplayFormat.FormatString = Maschera

            End Select

        Catch ex As Exception
            ' Any exception anywhere in the build ends here. The row may already have been added
            ' to the grid, with Campo.Controllo set.
            errore.CodiceErrore = "E374"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        ' Reached for every field type, including those the Select Case does not handle, which
        ' keep the grid's default editor.
        Return True

    End Function

End Class
