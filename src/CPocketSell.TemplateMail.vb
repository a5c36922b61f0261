' Fills mail subject and body templates with record values, and builds the right-click popup menus
' for table rows. Each template block is a base64 TX Text Control document whose text fields carry
' JSON metadata. GeneraBloccoTemplateMail loads a block into the shared FM.TFinale control, writes
' a formatted value into each field, strips the field markers and returns plain text. Both
' GeneraTemplateMail overloads parse the template JSON and run that for the subject and the body.
' The popup builders reset FM's shared menu, attach items whose tag arrays name a command for
' PremoBottonePOPDettaglio, and show the menu at the cursor.
Imports System.Drawing.Printing
Imports DevExpress.Spreadsheet
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports ST = System.IO
Imports DevExpress.XtraEditors
Imports DevExpress.XtraReports
Imports DevExpress.XtraGrid
Imports DevExpress.Utils.Text
Imports DevExpress.XtraRichEdit.Model
Imports System.Security.Cryptography
Imports DevExpress.XtraBars
Imports DevExpress.XtraMap
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices
Imports TS = System.TimeSpan

Partial Friend Class CPocketSell

    ''' <summary>
    ''' Returns the plain text of one template block with its fields filled in. Any failure shows
    ''' the message through FM and returns an empty string, so callers never see the exception.
    ''' </summary>
    Private Function GeneraBloccoTemplateMail(BloccoTesto As String, Dettaglio As IDettaglio) As String
        Dim Temp As String = ""

        ' The control is shared through FM, so it is cleared first to stop an earlier block's
        ' content leaking into this one.
        Dim TX As TXTextControl.TextControl = FM.TFinale
        TX.ResetContents()
        Try
            ' The block must be valid base64 holding the control's internal Unicode format;
            ' anything else throws and ends in the catch.
            Dim Bytes() As Byte = System.Convert.FromBase64String(BloccoTesto)
            TX.Load(Bytes, TXTextControl.BinaryStreamType.InternalUnicodeFormat)

            For i As Integer = 0 To TX.TextFields.Count - 1
                Dim Campo As TXTextControl.TextField = TX.TextFields(i)
                ' Each field's name is a JSON object. Keys NC, TC and MS give the field name,
                ' field type and mask; a missing key throws and aborts the whole block.
                Dim MyName As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Campo.Name)
                Dim NomeCampo As String = MyName("NC").ToString
                Dim TipoCampo As CDati.TipoCampo = MyName("TC")
                Dim Maschera As String = MyName("MS").ToString
                Dim ValoreCampo As String = ""

                ' A field the detail does not supply is still formatted, with Nothing as its
                ' value, so its placeholder text is always replaced.
                If Dettaglio.ElencoCampi.ContainsKey(NomeCampo) Then
                    ValoreCampo = FormattaCampoTemplateMail(TipoCampo, Dettaglio.ElencoCampi(NomeCampo)(False), Maschera)
                Else
                    ValoreCampo = FormattaCampoTemplateMail(TipoCampo, Nothing, Maschera)
                End If

                Campo.Text = ValoreCampo
                ' Clearing the name marks the field as processed, so the next loop removes it.
                Campo.Name = ""
            Next

            ' Fields are removed one at a time and the scan restarts after each removal, because
            ' removing shifts the indices of the remaining fields. Every field cleared above has
            ' an empty name, which does not start with "<", so it is removed. Only fields whose
            ' name starts with "<" survive.
            Dim Rimasto As Boolean = True

            While Rimasto
                Rimasto = False
                For i As Integer = 0 To TX.TextFields.Count - 1
                    Dim Campo As TXTextControl.TextField = TX.TextFields(i)
                    If Mid(Campo.Name, 1, 1) <> "<" Then
                        TX.TextFields.Remove(Campo, True)
                        Rimasto = True
                        Exit For
                    End If
                Next
            End While

            ' Only the text is returned; formatting in the control is dropped.
            Temp = TX.Text
        Catch ex As Exception
            FM.VisualizzaErrore(ex.Message)
            Return ""
        End Try

        Return Temp
    End Function

    ''' <summary>
    ''' Overload for a DataRow source. DatiTemplate(2) must hold the template JSON. The result is
    ''' always a two-element array of subject and body, which stay empty when a key is missing.
    ''' </summary>
    Public Function GeneraTemplateMail(Riga As DataRow, DatiTemplate() As Object, ByRef errore As CPocketSell.CErrore) As Object()
        errore.Reset()
        Dim Valori As Object() = {"", ""}

        Try
            ' Only failures here, such as bad JSON, set E300; errors inside block generation are
            ' shown and swallowed there, giving an empty string instead.
            Dim Template As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(DatiTemplate(2))

            ' Subject and body are optional and independent, so a template may fill either one or
            ' both.
            If Template.ContainsKey("subject") Then
                Valori(0) = GeneraBloccoTemplateMail(Template("subject"), Riga)
            End If

            If Template.ContainsKey("body") Then
                Valori(1) = GeneraBloccoTemplateMail(Template("body"), Riga)
            End If
        Catch ex As Exception
            errore.CodiceErrore = "E300"
            errore.MessaggioErrore = ex.Message
        End Try

        Return Valori
    End Function

    ''' <summary>
    ''' Same flow as the DataRow overload, but reads values from an IDettaglio and reports E301 on
    ''' failure.
    ''' </summary>
    Public Function GeneraTemplateMail(Dettaglio As IDettaglio, DatiTemplate() As Object, ByRef errore As CPocketSell.CErrore) As Object()
        errore.Reset()
        Dim Valori As Object() = {"", ""}

        Try
            Dim Template As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(DatiTemplate(2))

            If Template.ContainsKey("subject") Then
                Valori(0) = GeneraBloccoTemplateMail(Template("subject"), Dettaglio)
            End If

            If Template.ContainsKey("body") Then
                Valori(1) = GeneraBloccoTemplateMail(Template("body"), Dettaglio)
            End If
        Catch ex As Exception
            errore.CodiceErrore = "E301"
            errore.MessaggioErrore = ex.Message
        End Try

        Return Valori
    End Function


    Public Sub ClickRigaDettaglioTabella(Tabella As CTabella, Riga As DataRow, e As MouseEventArgs)
    End Sub


    Public Sub ClickDestroTabellaGenerica(Tabella As CTabella, Riga As DataRow, e As MouseEventArgs)
        ' The popup and its item list are shared on FM, so they are reset before new items are
        ' added.
        FM.ResettaPopMenu()

        Dim BC As BarItem

        ' Each tag array holds the detail, a command name, the table and the row;
        ' PremoBottonePOPDettaglio uses it to decide what to run.
        BC = FM.AggiungiVocePopMenu(TR("INSERTROW"), {Tabella.Dettaglio, "INSERISCIRIGA", Tabella, Riga}, My.Resources.Resources.add_row32, True)
        AddHandler BC.ItemClick, AddressOf PremoBottonePOPDettaglio

        BC = FM.AggiungiVocePopMenu(TR("COPY"), {Tabella.Dettaglio, "COPIARIGHETABELLA2", Tabella, Riga}, My.Resources.Resources.copy2, True)
        AddHandler BC.ItemClick, AddressOf PremoBottonePOPDettaglio
        BC = FM.AggiungiVocePopMenu(TR("CUT"), {Tabella.Dettaglio, "TAGLIARIGHETABELLA2", Tabella, Riga}, My.Resources.Resources.scissors32, True)
        AddHandler BC.ItemClick, AddressOf PremoBottonePOPDettaglio
        ' Paste is offered only while RigheCopiate holds rows. This generic menu uses the commands
        ' ending in 2, while the row menu below uses RigheTabelleCopiate.
        If RigheCopiate.Count > 0 Then
            BC = FM.AggiungiVocePopMenu(TR("PASTE"), {Tabella.Dettaglio, "INCOLLARIGHETABELLA2", Tabella, Riga}, My.Resources.Resources.paste32, True)
            AddHandler BC.ItemClick, AddressOf PremoBottonePOPDettaglio
        End If

        ' The popup is shown only when at least one item was registered.
        If FM.BottoniMenuPop.Count > 0 Then
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
            FM.PM.ShowPopup(Control.MousePosition)
        End If
    End Sub

    Public Sub ClickDestroRigaDettaglioTabella(Tabella As CTabella, Riga As DataRow, UsaArchivi As Boolean, e As MouseEventArgs)
        FM.ResettaPopMenu()

        Dim BC As BarItem

        ' The reminder submenu appears only when the table enables its reminder button. Items
        ' built for submenus pass False as the last argument, while top-level items pass True.
        If Tabella.VisualizzaBottone(CTabella.TipoBottone.Promemoria) Then
            Dim ElencoBottoni As New List(Of BarItem)

            ' With no templates there is a single new-reminder item. Otherwise a nested submenu
            ' offers a plain reminder, with Nothing as the fifth tag element, plus one item per
            ' template, labelled by its DES value and carrying the template itself.
            If Tabella.TemplatePromemoria.Count = 0 Then
                BC = FM.AggiungiVocePopMenu(NT.TR("NEWREMINDER"), {Tabella.Dettaglio, "NUOVOPTABELLA", Tabella, Riga, Nothing}, My.Resources.Resources.push_pin, False)
                ElencoBottoni.Add(BC)
                AddHandler BC.ItemClick, AddressOf PremoBottonePOPDettaglio
            Else
                Dim ElencoSottoBottoni As New List(Of BarItem)
                BC = FM.AggiungiVocePopMenu(NT.TR("NEWREMINDER"), {Tabella.Dettaglio, "NUOVOPTABELLA", Tabella, Riga, Nothing}, My.Resources.Resources.push_pin, False)
                ElencoSottoBottoni.Add(BC)
                AddHandler BC.ItemClick, AddressOf PremoBottonePOPDettaglio

                For Each Template As JObject In Tabella.TemplatePromemoria
                    BC = FM.AggiungiVocePopMenu(Template("DES").ToString, {Tabella.Dettaglio, "NUOVOPTABELLA", Tabella, Riga, Template}, My.Resources.Resources.push_pin, False)
                    AddHandler BC.ItemClick, AddressOf PremoBottonePOPDettaglio
                    ElencoSottoBottoni.Add(BC)
                Next

                Dim BC2 As BarItem = FM.AggiungiMenuPopMenu(NT.TR("NEWREMINDER"), My.Resources.Resources.push_pin2, ElencoSottoBottoni, False)
                ElencoBottoni.Add(BC2)
            End If

            ' Loads the existing reminders for this table and this row's gguid, skipping those
            ' with eli set and listing the newest first; each becomes an item that carries its
            ' notification row.
            Dim Tavola As DataTable = NT.Sistema.Tabella("SELECT * FROM so_notifications WHERE tap='" & Replace(Tabella.NomeTabella, "'", "''") & "' AND gguidp='" & Replace(Riga("gguid").ToString, "'", "''") & "' AND eli = 0 ORDER by noticedate DESC")

            For Each RigaPromemoria As DataRow In Tavola.Rows
                BC = FM.AggiungiVocePopMenu(RigaPromemoria("notificationtitle"), {Tabella.Dettaglio, "PROMEMORIATABELLA", Tabella, Riga, RigaPromemoria}, My.Resources.Resources.bell32, False)
                ElencoBottoni.Add(BC)
                AddHandler BC.ItemClick, AddressOf PremoBottonePOPDettaglio
            Next

            ' The reminder submenu is added as a top-level entry ahead of the standard row
            ' commands.
            FM.AggiungiMenuPopMenu(NT.TR("REMINDER"), My.Resources.Resources.bell32, ElencoBottoni, True)
        End If

        BC = FM.AggiungiVocePopMenu(TR("INSERTROW"), {Tabella.Dettaglio, "INSERISCIRIGA", Tabella, Riga}, My.Resources.Resources.add_row32, True)
        AddHandler BC.ItemClick, AddressOf PremoBottonePOPDettaglio

        BC = FM.AggiungiVocePopMenu(TR("COPY"), {Tabella.Dettaglio, "COPIARIGHETABELLA", Tabella, Riga}, My.Resources.Resources.copy2, True)
        AddHandler BC.ItemClick, AddressOf PremoBottonePOPDettaglio
        BC = FM.AggiungiVocePopMenu(TR("CUT"), {Tabella.Dettaglio, "TAGLIARIGHETABELLA", Tabella, Riga}, My.Resources.Resources.scissors32, True)
        AddHandler BC.ItemClick, AddressOf PremoBottonePOPDettaglio
        ' Paste appears only when rows were copied or cut with the row-level copy commands.
        If RigheTabelleCopiate.Count > 0 Then
            BC = FM.AggiungiVocePopMenu(TR("PASTE"), {Tabella.Dettaglio, "INCOLLARIGHETABELLA", Tabella, Riga}, My.Resources.Resources.paste32, True)
            AddHandler BC.ItemClick, AddressOf PremoBottonePOPDettaglio
        End If
        BC = FM.AggiungiVocePopMenu(TR("DELETEROW"), {Tabella.Dettaglio, "ELIMINARIGHEDETTAGLIO", Tabella, Riga}, My.Resources.Resources.trash_can32, True)
        AddHandler BC.ItemClick, AddressOf PremoBottonePOPDettaglio

        If FM.BottoniMenuPop.Count > 0 Then
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
            FM.PM.ShowPopup(Control.MousePosition)
        End If

    End Sub


End Class
