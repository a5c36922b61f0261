' Helpers for field editing: pick a table or field name from a modal list, style and lay out the
' editors on detail forms, offer mail templates through a popup menu, hash and check passwords
' with bcrypt, and convert colours and fonts. The two pickers share one pattern: they build a
' DataTable, bind it to an FSceltaSuTabella grid in single-selection mode, show it modally and
' return a column of the chosen row, or "" when the form was closed with its X. The field helpers
' style the editor, its label and the IControlloCampo wrapper from shared colour and font
' settings. The mail methods hand the user's choice to PremoBottonePOPDettaglio through each menu
' item's tag array.
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Net.Mail
Imports System.IO.Compression


Imports DevExpress.XtraPrinting
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.Data
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraScheduler.Reporting
Imports DevExpress.XtraScheduler
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.LookAndFeel

Imports System.Runtime.InteropServices
Imports DevExpress.Utils
Imports DevExpress.XtraCharts
Imports DevExpress.XtraCharts.Base
Imports DevExpress.Map
Imports DevExpress.XtraDiagram
Imports DevExpress.XtraPrinting.Native
Imports DevExpress.XtraRichEdit.Fields
Imports DevExpress.XtraEditors.Popup
Imports DevExpress.Utils.Animation
Imports DevExpress.XtraSpreadsheet.Commands.Internal
Imports DevExpress.LookAndFeel.Design
Imports Zenrerex.X
Imports DevExpress.XtraEditors.Mask
Imports Microsoft.VisualBasic
Imports System.Runtime.Serialization.Json
Imports DevExpress.XtraDiagram.Commands
Imports Newtonsoft.Json.Linq

Partial Class CPocketSell

#Region "Campi"


#End Region

#Region "Proprietà"
#End Region

#Region "Metodo 8"

#Region "primi da spostare"
    ''' <summary>
    ''' Returns the name of the table the user picks, or "" if the dialog is closed with its X;
    ''' Titolo becomes the window caption.
    ''' </summary>
    Public Function SceltaTabella(ByVal Titolo As String) As String
        '@@@ ok
        Dim TabellaRitorno As String
        Dim Frm As New FSceltaSuTabella

        Frm.Text = Titolo
        Frm.Width = 300
        Frm.CTabella1.VisualizzaBottoni = False
        Frm.SelezioneSingola = True

        ' The grid gets a single text column, tablename; the rows below also fill NN and CC, so
        ' the table relies on CreaColonneBase having added those columns.
        Dim TD As New DataTable
        Dim Col As DataColumn = New DataColumn
        Col.ColumnName = "tablename"
        Col.DataType = System.Type.GetType("System.String")
        TD.Columns.Add(Col)

        MMain.DB.CreaColonneBase(TD)

        MMain.DB.AggiungiColonnaGriglia(Sistema, Frm.CTabella1.VistaGriglia, Frm.CTabella1,
                                        New CDati.CCampo(CDati.TipoCampo.Testo, "tablename", TR("TABLE"), 150, ColoreTestoColonna, ColoreDisattivatoCampo), False, Errore, False).ToolTip = ""

        'carico dal server le tabelle a cui ho diritto di accesso
        Sistema.Tabella("SELECT * FROM so_tables WHERE eli=0 ORDER BY tablename")
        Dim Lista As Dictionary(Of String, Double)
        Lista = Sistema.ElencoTabelle
        ' The dictionary keys are copied into a list and the rows are built from that copy.
        Dim Keys As List(Of String) = New List(Of String)(Lista.Keys)

        For Each Value In Keys
            ' Non-superusers never see names whose first three characters, compared
            ' case-insensitively, are so_ or lo_: "SO_users" is hidden and "orders" is shown,
            ' while a superuser sees every key.
            If SuperU = False Then
                If LCase(Mid(Value, 1, 3)) <> "so_" And LCase(Mid(Value, 1, 3)) <> "lo_" Then
                    Dim Riga = TD.NewRow
                    Riga("tablename") = Value
                    Riga("NN") = False
                    Riga("CC") = 0
                    TD.Rows.Add(Riga)
                End If
            Else
                Dim Riga = TD.NewRow
                Riga("tablename") = Value
                Riga("NN") = False
                Riga("CC") = 0
                TD.Rows.Add(Riga)
            End If
        Next

        Frm.CTabella1.TabellaDati = TD
        Frm.ShowDialog()
        ' Closing with X returns an empty string, so callers must treat "" as "no choice".
        If Frm.ChiusoConX Then
            TabellaRitorno = ""
        Else
            TabellaRitorno = Frm.RigaSelezionata("tablename")
        End If

        Return TabellaRitorno

    End Function

    ''' <summary>
    ''' Lists the name and label of every CCampo in Lista and returns the NomeCampo of the chosen
    ''' row, or "" when the dialog is closed with X or a grid column can't be added.
    ''' </summary>
    Public Function SceltaCampo(ByVal NomeTabella As String, ByVal Lista As List(Of CDati.CCampo)) As String
        '@@@ ok
        Dim FieldRitorno As String
        Dim Frm As New FSceltaSuTabella
        Frm.Text = TR("FIELDTABLE") & " " & NomeTabella

        Dim TD As New DataTable

        Dim Col As DataColumn = New DataColumn
        Col.Caption = TR("FIELD")
        Col.ColumnName = "nomecampo"
        Col.DataType = System.Type.GetType("System.String")
        TD.Columns.Add(Col)

        Col = New DataColumn
        Col.Caption = TR("LABELFIELD")
        Col.ColumnName = "etichettacampo"
        Col.DataType = System.Type.GetType("System.String")
        TD.Columns.Add(Col)

        ' AggiungiColonnaGriglia returning Nothing signals failure, with the reason in Errore; the
        ' message is shown and "" is returned before the dialog opens.
        If IsNothing(MMain.DB.AggiungiColonnaGriglia(Sistema, Frm.CTabella1.VistaGriglia, Frm.CTabella1,
                                                     New CDati.CCampo(CDati.TipoCampo.Testo, "nomecampo", TR("FIELDNAME"),
                                                                100), False, Errore, False)) Then
            MMain.FM.VisualizzaErrore(Errore.MessaggioErrore) : Return ""
        End If

        If IsNothing(MMain.DB.AggiungiColonnaGriglia(Sistema, Frm.CTabella1.VistaGriglia, Frm.CTabella1,
                                                     New CDati.CCampo(CDati.TipoCampo.Testo, "etichettacampo", TR("LABELFIELD"),
                                                                100), False, Errore, False)) Then
            MMain.FM.VisualizzaErrore(Errore.MessaggioErrore) : Return ""
        End If

        Frm.SelezioneSingola = True
        Frm.CTabella1.TabellaDati = TD
        ' The auto-filter row lets the user type to narrow a long field list.
        Frm.CTabella1.VistaGriglia.OptionsView.ShowAutoFilterRow = True

        For Each Value In Lista
            Dim Riga = Frm.CTabella1.TabellaDati.NewRow
            ' Each row gets a fresh GUID string, so rows stay distinct even when two fields share
            ' a name.
            Riga("gguid") = Guid.NewGuid.ToString()
            Riga("NN") = False
            Riga("CC") = 0
            If Value.NomeCampo = "" Then
                Riga("nomecampo") = ""
            Else
                Riga("nomecampo") = Value.NomeCampo
            End If
            If Value.EtichettaCampo = "" Then
                Riga("etichettacampo") = ""
            Else
                Riga("etichettacampo") = Value.EtichettaCampo
            End If
            Frm.CTabella1.TabellaDati.Rows.Add(Riga)
        Next

        Frm.ShowDialog()
        If Frm.ChiusoConX Then
            FieldRitorno = ""
        Else
            FieldRitorno = Frm.RigaSelezionata("nomecampo")
        End If

        Return FieldRitorno

    End Function
#End Region


    ''' <summary>
    ''' Hides the editor and greys both the wrapper background and the label to mark a field that
    ''' can't be shown.
    ''' </summary>
    Public Sub StileControlloCampoNONVisualizzabile(ControlloCampo As Object, ControlloEtichetta As LabelControl, Controllo As IControlloCampo)
        ControlloCampo.visible = False
        Controllo.ColoreSfondoCampo = Color.LightGray
        ControlloEtichetta.ForeColor = Color.Gray
    End Sub


    ''' <summary>
    ''' Applies a field's style dictionary. The colour keys CDT (text), CDS (background), CTE
    ''' (label) and CBO (border) hold ARGB integers turned into colours by COLORE; a missing key
    ''' falls back to the shared default colour.
    ''' </summary>
    Public Sub StileControlloCampoMobile(ControlloCampo As Object, ControlloEtichetta As LabelControl, Campo As CDati.CCampoControllo, Controllo As IControlloCampo)
        ControlloCampo.Properties.Appearance.Options.UseForeColor = True
        ControlloCampo.Properties.Appearance.Options.UseBackColor = True
        ControlloCampo.Properties.Appearance.Options.UseFont = True

        ControlloEtichetta.ToolTip = "[" & Campo.NomeCampo & "]"

        If Campo.Stile.ContainsKey("CDT") Then
            ' Example: a CDT of -65536 is 0xFFFF0000, so Color.FromArgb gives opaque red text.
            ControlloCampo.Properties.Appearance.ForeColor = COLORE(CInt(Campo.Stile("CDT")))
        Else
            ControlloCampo.Properties.Appearance.ForeColor = ColoreTestoCampo
        End If
        If Campo.Stile.ContainsKey("CDS") Then
            ControlloCampo.Properties.Appearance.BackColor = COLORE(CInt(Campo.Stile("CDS")))
        Else
            ControlloCampo.Properties.Appearance.BackColor = ColoreSfondoCampo
        End If
        ' The wrapper keeps the background actually applied, whether it came from CDS or from the
        ' default.
        Controllo.ColoreSfondoCampo = ControlloCampo.Properties.Appearance.BackColor


        If Campo.Stile.ContainsKey("CTE") Then
            ControlloEtichetta.ForeColor = COLORE(CInt(Campo.Stile("CTE")))
        Else
            ControlloEtichetta.ForeColor = ColoreEtichettaCampo
        End If

        If Campo.Stile.ContainsKey("CBO") Then
            Controllo.ColoreBordo = COLORE(CInt(Campo.Stile("CBO")))
        Else
            Controllo.ColoreBordo = ColoreBordoControllo
        End If

        ' Unlike the colour keys, TF is read without ContainsKey, so the dictionary must hold it.
        ' A value of 1 gives bold, 2 gives italic, and any other value leaves the appearance font
        ' as it was.
        Select Case Campo.Stile("TF")
            Case 1
                ControlloCampo.Properties.Appearance.Font = New Font(FontCampoMobile.Name, FontCampoMobile.Size, FontStyle.Bold)
            Case 2
                ControlloCampo.Properties.Appearance.Font = New Font(FontCampoMobile.Name, FontCampoMobile.Size, FontStyle.Italic)
        End Select
        ' The label text is the field's label passed through NT.TRD; the tooltip above shows the
        ' raw field name in brackets.
        ControlloEtichetta.Text = NT.TRD(Campo.EtichettaCampo)
    End Sub

    ''' <summary>
    ''' Sets the look shared by every field editor: focus colours, skin, no border, label and editor
    ''' fonts, and the label aligned to the top.
    ''' </summary>
    Public Sub InizializzaControlloCampo(ControlloCampo As Object, ControlloEtichetta As LabelControl, ControlloPadre As Control)
        ControlloCampo.Properties.AppearanceFocused.Options.UseBackColor = True
        ControlloCampo.Properties.AppearanceFocused.Options.UseForeColor = True

        ControlloCampo.Properties.AppearanceFocused.BackColor = ColoreFocusCampo
        ControlloCampo.Properties.AppearanceFocused.ForeColor = ColoreTestoFocusCampo
        ControlloCampo.Properties.LookAndFeel.SkinName = SkinControllo
        ControlloCampo.BorderStyle = Controls.BorderStyles.NoBorder

        ControlloEtichetta.Appearance.Font = FontEtichettaMobile
        ControlloCampo.Font = FontCampoMobile

        ControlloEtichetta.ForeColor = ColoreEtichettaCampo

        ControlloEtichetta.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Default
        ControlloEtichetta.Appearance.Options.UseTextOptions = True
        ControlloEtichetta.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
    End Sub

    ''' <summary>
    ''' Brings forward the tab page that holds the field, for both CDettaglio and CDettaglioMobile
    ''' details; it does nothing when the page or the detail is Nothing.
    ''' </summary>
    Public Sub TabCampo(ControlloCampo As IControlloCampo)
        If Not IsNothing(ControlloCampo.PaginaTab) And Not IsNothing(ControlloCampo.Dettaglio) Then
            If TypeOf ControlloCampo.Dettaglio Is CDettaglio Then
                CType(ControlloCampo.Dettaglio, CDettaglio).ContenitoreTAB.SelectedTabPage = ControlloCampo.PaginaTab
            End If
            If TypeOf ControlloCampo.Dettaglio Is CDettaglioMobile Then
                CType(ControlloCampo.Dettaglio, CDettaglioMobile).ContenitoreTAB.SelectedTabPage = ControlloCampo.PaginaTab
            End If
        End If
    End Sub


    ''' <summary>
    ''' Paints the field's container with the editor's focus background, then scrolls the container
    ''' only when the field lies outside the visible band.
    ''' </summary>
    Public Sub FocusCampo(ControlloCampo As Control, ControlloFocus As Object, ContenitoreScroll As XtraScrollableControl)
        ControlloCampo.BackColor = ControlloFocus.Properties.AppearanceFocused.BackColor
        If IsNothing(ContenitoreScroll) = False Then
            ' AutoScrollPosition reads back as negative offsets once scrolled, so Math.Abs gives
            ' the scrolled distance. Example: scrolled 200, view height 400, field Top 580 and
            ' height 40; 620 is past 600, so the view scrolls to 570.
            If (ControlloCampo.Top + ControlloFocus.Height) > (Math.Abs(ContenitoreScroll.AutoScrollPosition.Y) + ContenitoreScroll.ClientSize.Height) Then
                ContenitoreScroll.AutoScrollPosition = New Point(0, ControlloCampo.Top - 10)
            Else
                ' The field starts above the visible area. Example: scrolled 300 and field Top
                ' 250, so the view scrolls to 240, leaving a 10-pixel margin above the field.
                If ControlloCampo.Top < Math.Abs(ContenitoreScroll.AutoScrollPosition.Y) Then
                    ContenitoreScroll.AutoScrollPosition = New Point(0, ControlloCampo.Top - 10)
                End If

            End If
        End If

    End Sub
    ''' <summary>
    ''' Places the label as a 16-pixel strip at (5,2) and the editor below it, filling the rest of
    ''' the parent. Example: a parent 50 high gives an editor Top of 19 and a Height of 50-19-1=30.
    ''' On Error Resume Next skips any assignment that fails and carries on with the next.
    ''' </summary>
    Public Sub RidimensionaCampo(ControlloCampo As Control, ControlloEtichetta As LabelControl, ControlloPadre As Control)
        '@@@ OK
        On Error Resume Next
        ' Inside a CCheck the editor is a fixed 50-pixel box at left 20, and the label takes
        ' nearly the full parent width.
        If TypeOf ControlloPadre Is CCheck Then
            ControlloCampo.Left = 20
            ControlloCampo.Width = 50
            ControlloEtichetta.Width = ControlloPadre.Width - 2
        Else
            ControlloCampo.Left = 1
            ControlloCampo.Width = ControlloPadre.Width - 2
            ControlloEtichetta.Width = ControlloCampo.Width - 2
        End If

        ControlloEtichetta.Height = 16
        ControlloEtichetta.Left = 5
        ControlloEtichetta.Top = 2

        ControlloCampo.Top = ControlloEtichetta.Top + ControlloEtichetta.Height + 1
        ControlloCampo.Height = ControlloPadre.Height - ControlloCampo.Top - 1
    End Sub


    ''' <summary>
    ''' Returns False with a message when Email is empty or the template query throws (code E115).
    ''' With no templates for the table, it opens the mail window addressed to Email. Otherwise it
    ''' shows a popup menu whose items pass {Dettaglio, "INVIAMAILTEMPLATE", address, template} to
    ''' PremoBottonePOPDettaglio. True therefore means a window or menu was shown, not that mail was
    ''' sent.
    ''' </summary>
    Public Function InviaEmailBaseDaDettaglio(ByVal NomeTabella As String, ByVal Email As String, ByVal Dettaglio As IDettaglio, ByRef errore As CErrore) As Boolean
        '@@@ ok
        errore.Reset()

        Dim TabellaMail As DataTable
        Dim ValoriBottone As Object()

        If Email = "" Then
            errore.MessaggioErrore = TR("NOADDRESSMAIL")
            Return False
        End If


        Try

            '@@@ ok
            'LEGGO TUTTI I TEMPLATE MAIL PER LA TABELLA 
            TabellaMail = Sistema.Tabella("SELECT * FROM so_mails WHERE tablename='" & Replace(NomeTabella, "'", "''") & "' AND eli=0 ORDER by mailname")

            If TabellaMail.Rows.Count = 0 Then
                Dim EP As New CInviaMail
                EP.AddRecipientTo(Email)

                EP.SendMailPopup("", "")
            Else

                FM.ResettaPopMenu()
                ' The first item carries an empty address and no template; each template item
                ' carries Email and the array {mailname, gguid, mailwindows}.
                AddHandler FM.AggiungiVocePopMenu(TR("EMPTY2"), New Object() {Dettaglio, "INVIAMAILTEMPLATE", "", Nothing}, My.Resources.Resources.inbox32b, True).ItemClick, AddressOf PremoBottonePOPDettaglio
                For Each r As DataRow In TabellaMail.Rows
                    ValoriBottone = New Object() {r("mailname"), r("gguid"), r("mailwindows")}
                    AddHandler FM.AggiungiVocePopMenu(ValoriBottone(0), New Object() {Dettaglio, "INVIAMAILTEMPLATE", Email, ValoriBottone}, My.Resources.Resources.inbox32b, True).ItemClick, AddressOf PremoBottonePOPDettaglio
                Next
                If FM.BottoniMenuPop.Count > 0 Then
                    FM.PM.AddItems(FM.BottoniMenuPop.ToArray())
                    ' The menu opens at the current mouse position, so it appears where the user
                    ' clicked.
                    FM.PM.ShowPopup(Control.MousePosition)
                End If

            End If

            TabellaMail = Nothing

        Catch ex As Exception
            errore.CodiceErrore = "E115"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function


    ''' <summary>
    ''' Same flow as InviaEmailBaseDaDettaglio, but for a grid row: the tag uses
    ''' "INVIAMAILTEMPLATERIGA", has no detail in slot 0, adds the DataRow as a fifth element, and
    ''' sends Email even in the blank item. Failures set code E116.
    ''' </summary>
    Public Function InviaEmailBaseDaRiga(ByVal NomeTabella As String, ByVal Email As String, ByVal Riga As DataRow, ByRef errore As CErrore) As Boolean
        '@@@ ok
        errore.Reset()

        Dim TabellaMail As DataTable
        Dim ValoriBottone As Object()

        If Email = "" Then
            errore.MessaggioErrore = TR("NOADDRESSMAIL")
            Return False
        End If


        Try

            '@@@ ok
            'LEGGO TUTTI I TEMPLATE MAIL PER LA TABELLA 
            TabellaMail = Sistema.Tabella("SELECT * FROM so_mails WHERE tablename='" & Replace(NomeTabella, "'", "''") & "' AND eli=0 ORDER by mailname")

            If TabellaMail.Rows.Count = 0 Then
                Dim EP As New CInviaMail
                EP.AddRecipientTo(Email)
                EP.SendMailPopup("", "")
            Else

                FM.ResettaPopMenu()
                AddHandler FM.AggiungiVocePopMenu(TR("EMPTY2"), New Object() {Nothing, "INVIAMAILTEMPLATERIGA", Email, Nothing, Riga}, My.Resources.Resources.inbox32b, True).ItemClick, AddressOf PremoBottonePOPDettaglio
                For Each r As DataRow In TabellaMail.Rows
                    ValoriBottone = New Object() {r("mailname"), r("gguid"), r("mailwindows")}
                    AddHandler FM.AggiungiVocePopMenu(ValoriBottone(0), New Object() {Nothing, "INVIAMAILTEMPLATERIGA", Email, ValoriBottone, Riga}, My.Resources.Resources.inbox32b, True).ItemClick, AddressOf PremoBottonePOPDettaglio
                Next
                If FM.BottoniMenuPop.Count > 0 Then
                    FM.PM.AddItems(FM.BottoniMenuPop.ToArray())
                    FM.PM.ShowPopup(Control.MousePosition)
                End If

            End If

            TabellaMail = Nothing

        Catch ex As Exception
            errore.CodiceErrore = "E116"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Returns a bcrypt hash of the password, or "" if hashing throws. The salt is random and
    ''' stored in the hash, so the same password hashes differently each time; compare with
    ''' ControllaPassWordPHP, not by string equality.
    ''' </summary>
    Public Function ConvertiPassWordPHP(ByVal PassWordInChiaro As String) As String
        Try
            ConvertiPassWordPHP = BCrypt.Net.BCrypt.HashString(PassWordInChiaro)
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Checks a plain password against a bcrypt hash; any exception, such as a malformed hash, is
    ''' reported as a mismatch.
    ''' </summary>
    Public Function ControllaPassWordPHP(ByVal PassWordInChiaro As String, ByVal PassWordHash As String) As Boolean
        Try
            ControllaPassWordPHP = BCrypt.Net.BCrypt.Verify(PassWordInChiaro, PassWordHash)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Turns a packed ARGB integer into a Color, with alpha in the top byte: -16777216 (0xFF000000)
    ''' is opaque black, while 255 gives blue with alpha 0, which draws as fully transparent.
    ''' </summary>
    Public Function COLORE(ByVal Intero As Integer) As System.Drawing.Color
        Try
            Dim G As Color
            G = Color.FromArgb(Intero)
            COLORE = G
        Catch ex As Exception
            COLORE = System.Drawing.Color.Black
        End Try
    End Function
    ''' <summary>
    ''' Inverse of the overload above, so COLORE(COLORE(c)) gives back the same ARGB value; style
    ''' values are stored in this form.
    ''' </summary>
    Public Function COLORE(ByVal Valore As Color) As Integer
        COLORE = Valore.ToArgb()
    End Function


    ''' <summary>
    ''' Builds a Font from a JSON object with family F, size S and boolean flags B, I, ST and U.
    ''' Each FontStyle flag is a separate bit, so adding them works like Or: bold plus underline
    ''' gives 1+4=5.
    ''' </summary>
    Public Function CARATTERE(ByVal Font As JObject) As Font
        Dim F1, F2 As Font
        Dim I As Integer = 0

        F1 = New Font(Font("F").ToString, Font("S").ToObject(Of Single))
        F1.Dispose()
        If Font("B").ToObject(Of Boolean) Then I = I + FontStyle.Bold
        If Font("I").ToObject(Of Boolean) Then I = I + FontStyle.Italic
        If Font("ST").ToObject(Of Boolean) Then I = I + FontStyle.Strikeout
        If Font("U").ToObject(Of Boolean) Then I = I + FontStyle.Underline

        ' The caller owns the returned Font and is responsible for disposing it.
        F2 = New Font(Font("F").ToString, Font("S").ToObject(Of Single), CType(I, FontStyle))
        Return F2

    End Function


#End Region

End Class
