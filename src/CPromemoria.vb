' Shows the reminders linked to the current detail record as a list in AccordionControl2 and lets
' the user create or edit them through FPromemoria. Assigning Dettaglio queries so_notifications
' and rebuilds the list, and Aggiorna repeats that query. Clicking a list entry edits the
' notification built from its row. The context button either opens a blank form or, when
' TemplatePromemoria has entries, shows a popup menu whose items lead to PremoBottonePOP. After a
' confirmed form, each path resolves the title and description templates against Dettaglio, saves
' the notification, rebuilds the list and then refreshes the main form's notification panel.
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraBars.Controls
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraSpreadsheet.Commands
Imports Newtonsoft.Json.Linq

Friend Class CPromemoria
    ''' <summary>
    ''' Stays Nothing until a non-null value is first assigned, because the setter ignores Nothing.
    ''' </summary>
    Private _Dettaglio As IDettaglio = Nothing

    Public Property Dettaglio As IDettaglio
        Get
            Return _Dettaglio
        End Get
        Set(ByVal Value As IDettaglio)
            If Not IsNothing(Value) Then
                _Dettaglio = Value
                ' An empty GGUID stores the detail but leaves the previous list on screen.
                If _Dettaglio.GGUID <> "" Then
                    ' Redraw stays suspended while the list is rebuilt, and the Finally block
                    ' resumes it even if the query throws.
                    Me.AccordionControl2.BeginUpdate()
                    Try
                    ' Only elements recorded in Elenco are removed, so elements created in the
                    ' designer stay in the control.
                    For Each el As AccordionControlElement In Elenco
                        Me.AccordionControl2.Elements.Remove(el)
                    Next
                    Elenco.Clear()
                    ' Single quotes are doubled so the values stay inside the SQL literals, so a
                    ' GGUID of O'X is sent as 'O''X'. Only rows with eli 0, arc below 9000 and an
                    ' empty dsp are read, newest noticedate first.
                    Dim Tbl As DataTable = MMain.NT.Sistema.Tabella("SELECT * FROM so_notifications WHERE tap='" & Replace(_Dettaglio.NomeTabella, "'", "''") & "' AND gguidp='" & Replace(_Dettaglio.GGUID, "'", "''") & "' AND eli = 0 and arc < 9000 and dsp='' ORDER by noticedate DESC")
                    For Each row As DataRow In Tbl.Rows
                        Dim el As AccordionControlElement = Me.AccordionControl2.Elements.Add
                        ' Uses the control's markup, putting the title on the first line and the
                        ' description below it in smaller gray text.
                        el.Text = String.Format("{0}<br><size=9><color=gray>{1}", row.Item("notificationtitle"), row.Item("notificationdescription"))
                        el.Style = ElementStyle.Item
                        el.Appearance.Normal.Font = New System.Drawing.Font("Calibri", 11)
                        el.Appearance.Normal.BackColor = Color.FromArgb(229, 230, 236)
                        el.Appearance.Hovered.Font = New System.Drawing.Font("Calibri", 11)
                        el.Appearance.Hovered.BackColor = Color.LightSlateGray
                        el.Appearance.Hovered.ForeColor = Color.White
                        el.Appearance.Pressed.Font = New System.Drawing.Font("Calibri", 11)
                        ' ElementClick casts this Tag back to a DataRow to build the notification.
                        el.Tag = row
                        Elenco.Add(el)
                    Next
                    Finally
                    Me.AccordionControl2.EndUpdate()
                    End Try
                End If
            End If
        End Set
    End Property

    Public Sub PremoBottonePOP(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        ' Tag is the two-item array built in ContextButtonClick: the marker, then either Nothing
        ' for a blank reminder or the chosen template JObject.
        If e.Item.Tag(0) = "NUOVOP" Then
            Using frm As New FPromemoria
            frm.TabellaPadre = _Dettaglio.NomeTabella
            frm.GGUIDPadre = _Dettaglio.GGUID
            frm.TabellaDettaglio = _Dettaglio.NomeTabella
            frm.GGUIDDettaglio = _Dettaglio.GGUID
            frm.Dettaglio = _Dettaglio
            frm.GGUIDPadre = _Dettaglio.GGUID
            If Not IsNothing(e.Item.Tag(1)) Then
                Dim riga As JObject = e.Item.Tag(1)
                ' The template's CDATA, CTITLE and CDESC values prefill the form.
                frm.CapoData = riga("CDATA").ToString
                frm.Titolo = riga("CTITLE").ToString
                frm.Descrizione = riga("CDESC").ToString
            End If
            frm.ShowDialog()
            If frm.PromemoriaCorretto = True Then
                If Not IsNothing(Dettaglio) Then
                    ' When Dettaglio is Nothing, the title and description keep the values the
                    ' form gave them.
                    frm.Notifica.Titolo = MMain.DB.CreaAbbinamenti(MMain.NT.Sistema, Dettaglio, frm.Notifica.TemplateTitolo)
                    frm.Notifica.Descrizione = MMain.DB.CreaAbbinamenti(MMain.NT.Sistema, Dettaglio, frm.Notifica.TemplateDescrizione)
                End If
                ' If the save fails, the error is shown and the list is not refreshed.
                If MMain.DB.SalvaNotifica(MMain.NT.Sistema, frm.Notifica, MMain.Errore) = False Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                ' Aggiorna reruns the Dettaglio setter, so the list shows the saved reminder.
                If Aggiorna(MMain.Errore) = False Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    Exit Sub
                End If
                If Not IsNothing(MMain.FM) Then
                    ' Runs last, and a failure here is only reported.
                    If MMain.FM.CNotifiche1.Aggiorna(MMain.Errore) = False Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                    End If
                End If
            End If
            End Using
        End If
    End Sub

    Private Sub AccordionControl2_ContextButtonClick(sender As Object, e As DevExpress.Utils.ContextItemClickEventArgs) Handles AccordionControl2.ContextButtonClick
        Dim acc = DirectCast(sender, AccordionControl)
        If IsNothing(e.Item.Tag) Then
            ' With no templates, the form opens directly instead of through the menu.
            If TemplatePromemoria.Count > 0 Then
                ' Clears the previous menu first so items do not pile up across clicks.
                MMain.FM.ResettaPopMenu()
                ' The first menu item is a blank reminder, then one item per template labelled by
                ' its DES value, all handled by PremoBottonePOP.
                AddHandler MMain.FM.AggiungiVocePopMenu(MMain.NT.TR("NEWREMINDER"), {"NUOVOP", Nothing}, My.Resources.Resources.push_pin, True).ItemClick, AddressOf PremoBottonePOP
                For Each riga As JObject In TemplatePromemoria
                    AddHandler MMain.FM.AggiungiVocePopMenu(riga("DES").ToString, {"NUOVOP", riga}, My.Resources.Resources.push_pin, True).ItemClick, AddressOf PremoBottonePOP
                Next
                MMain.FM.PM.AddItems(MMain.FM.BottoniMenuPop.ToArray())
                MMain.FM.PM.ShowPopup(Control.MousePosition)
            Else
                Using frm As New FPromemoria
                ' Only Dettaglio is passed here, while PremoBottonePOP also sets the parent and
                ' detail table and GGUID.
                frm.Dettaglio = _Dettaglio
                frm.ShowDialog()
                If frm.PromemoriaCorretto = True Then
                    If Not IsNothing(Dettaglio) Then
                        frm.Notifica.Titolo = MMain.DB.CreaAbbinamenti(MMain.NT.Sistema, Dettaglio, frm.Notifica.TemplateTitolo)
                        frm.Notifica.Descrizione = MMain.DB.CreaAbbinamenti(MMain.NT.Sistema, Dettaglio, frm.Notifica.TemplateDescrizione)
                    End If
                    If MMain.DB.SalvaNotifica(MMain.NT.Sistema, frm.Notifica, MMain.Errore) = False Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If
                    If Aggiorna(MMain.Errore) = False Then
                        MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        Exit Sub
                    End If
                    If Not IsNothing(MMain.FM) Then
                        If MMain.FM.CNotifiche1.Aggiorna(MMain.Errore) = False Then
                            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                        End If
                    End If
                End If
                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each entry is read for DES, CDATA, CTITLE and CDESC, and an empty array means no popup menu.
    ''' </summary>
    Public TemplatePromemoria As New JArray

    ''' <summary>
    ''' Resets the error first, then reassigns the current detail so the setter queries again. Any
    ''' exception becomes code E320 with its message, and the function returns False.
    ''' </summary>
    Public Function Aggiorna(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            Dettaglio = _Dettaglio
        Catch ex As Exception
            errore.CodiceErrore = "E320"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Holds the elements the setter added, so the next rebuild removes just those.
    ''' </summary>
    Dim Elenco As New List(Of AccordionControlElement)

    Sub New()
        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()
        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        Me.AccordionControlElement5.Text = NT.TR("REMINDER")
    End Sub

    Private Sub CPromemoria_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    Private Sub AccordionControl2_ElementClick(sender As Object, e As ElementClickEventArgs) Handles AccordionControl2.ElementClick
        ' Entries with an Integer Tag are ignored, so only elements carrying a DataRow open the
        ' form.
        If TypeOf DirectCast(e.Element, AccordionControlElement).Tag Is Integer Then
            Exit Sub
        End If
        Using frm As New FPromemoria
        frm.Dettaglio = _Dettaglio
        ' A Nothing result means the row could not be turned into a notification, and the reason
        ' is in MMain.Errore.
        Dim notifica As CDati.CNotifica = MMain.DB.CreaCNotifica(DirectCast(DirectCast(e.Element, AccordionControlElement).Tag, DataRow), MMain.Errore)
        If IsNothing(notifica) Then
            MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
            Exit Sub
        End If
        frm.Notifica = notifica
        frm.ShowDialog()
        ' Runs the same resolve, save and refresh sequence as the other two handlers.
        If frm.PromemoriaCorretto = True Then
            If Not IsNothing(Dettaglio) Then
                frm.Notifica.Titolo = MMain.DB.CreaAbbinamenti(MMain.NT.Sistema, Dettaglio, frm.Notifica.TemplateTitolo)
                frm.Notifica.Descrizione = MMain.DB.CreaAbbinamenti(MMain.NT.Sistema, Dettaglio, frm.Notifica.TemplateDescrizione)
            End If
            If MMain.DB.SalvaNotifica(MMain.NT.Sistema, frm.Notifica, MMain.Errore) = False Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Exit Sub
            End If
            If Aggiorna(MMain.Errore) = False Then
                MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                Exit Sub
            End If
            If Not IsNothing(MMain.FM) Then
                If MMain.FM.CNotifiche1.Aggiorna(MMain.Errore) = False Then
                    MMain.FM.VisualizzaErrore(MMain.Errore.MessaggioErrore)
                End If
            End If
        End If
        End Using
    End Sub

End Class
