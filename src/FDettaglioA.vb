' Hosts a CDettaglioMobile detail control as the window's first control and remembers the window
' size for each table in the user parameters, under a JSON array keyed "FORM". The table-name
' constructor restores a stored size, and Closed writes the current size back. Closing can cancel
' the close and show a save prompt instead. Each instance joins FormAttivi when built and leaves
' it when closed.
Imports System.ComponentModel
Imports DevExpress.XtraBars.Navigation
Friend Class FDettaglioA
    Public Sub New()


        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        FormAttivi.Add(Me)
    End Sub

    ''' <summary>
    ''' The first entry whose "S" equals the upper-cased table name sets the size. If no entry
    ''' matches, the designer size stays.
    ''' </summary>
    Public Sub New(ByVal tablename)


        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If NT.Sistema.ParametriUtente.TryGetValue("FORM", Nothing) Then
            For Each J As Newtonsoft.Json.Linq.JObject In NT.Sistema.ParametriUtente("FORM")
                If J("S") = UCase(tablename) Then
                    Me.Height = J("HEIGHT")
                    Me.Width = J("WIDTH")
                    Exit For
                End If
            Next
        End If
        FormAttivi.Add(Me)
    End Sub

    Private Sub FDettaglioA_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Closed and Closing cast Controls(0) directly, so the first control must be a
        ' CDettaglioMobile.
        Dim C As CDettaglioMobile = Me.Controls(0)
        ' The size is saved only in Normal state, so maximized or minimized sizes never overwrite
        ' the stored one.
        If Me.WindowState = FormWindowState.Normal Then
            Dim trovato As Boolean = False
            ' The array is created when missing so the loop and the later JArray cast always have
            ' something to work on.
            If Not NT.Sistema.ParametriUtente.TryGetValue("FORM", Nothing) Then NT.Sistema.ParametriUtente.Add("FORM", New Newtonsoft.Json.Linq.JArray)
            For Each J As Newtonsoft.Json.Linq.JObject In NT.Sistema.ParametriUtente("FORM")
                If J("T") = "FORM" AndAlso J("S") = UCase(C.NomeTabella) Then
                    J("HEIGHT") = Me.Height
                    J("WIDTH") = Me.Width
                    trovato = True
                    Exit For
                End If
            Next
            ' When no entry matches, a new one is appended, so each table keeps one entry.
            If trovato = False Then
                Dim x As New Newtonsoft.Json.Linq.JObject
                x.Add("T", "FORM")
                x.Add("S", UCase(C.NomeTabella))
                x.Add("HEIGHT", Me.Height)
                x.Add("WIDTH", Me.Width)
                CType(NT.Sistema.ParametriUtente("FORM"), Newtonsoft.Json.Linq.JArray).Add(x)
            End If
        End If

        ' The menu entry is removed and disposed. If it was the last entry, the whole group is
        ' removed and set to Nothing.
        If Not IsNothing(C.VoceMenu) Then
            FM.MenuAperti.Elements.Remove(C.VoceMenu)
            C.VoceMenu.Dispose()
            C.VoceMenu = Nothing
            If FM.MenuAperti.Elements.Count = 0 Then
                FM.AccordionControl1.Elements.Remove(FM.MenuAperti)
                FM.MenuAperti.Dispose()
                FM.MenuAperti = Nothing
            End If

        End If
        ' This undoes the constructor's registration and clears DettaglioAttuale, which Activated
        ' set.
        C.Dispose()
        DettaglioAttuale = Nothing
        FormAttivi.Remove(Me)
    End Sub

    Private Sub FDettaglioA_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Dim c As CDettaglioMobile = Me.Controls(0)
        ' With unsaved changes, the close is cancelled and a yes/no popup passes the control with
        ' "SALVAECHIUDI" or "CHIUDI" to the item handler.
        If c.Editabile And c.AbilitaSalva Then
            If c.MODATT Or c.MODATTTabelleAggiuntive Then
                'Aprire il messaggio di dialogo se salvare anziché trattare subito l'errore o mostrare il msg
                FM.ResettaPopMenu()
                FM.AggiungiTestoPopMenu(NT.TR("SAVE?"), My.Resources.Resources.diskette32, True)
                AddHandler FM.AggiungiVocePopMenu(NT.TR("YES"), {c, "SALVAECHIUDI"}, My.Resources.Resources.checkmark32, True).ItemClick, AddressOf NT.PremoBottonePOPDettaglio
                AddHandler FM.AggiungiVocePopMenu(NT.TR("NO"), {c, "CHIUDI"}, My.Resources.Resources.close32, True).ItemClick, AddressOf NT.PremoBottonePOPDettaglio
                FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
                FM.PM.ShowPopup(Windows.Forms.Control.MousePosition)
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub FDettaglioA_Load(sender As Object, e As EventArgs) Handles Me.Load
        FM.Cursor = Cursors.WaitCursor
        Me.Cursor = Cursors.WaitCursor
        If TypeOf Me.Controls(0) Is CDettaglioMobile Then
            CType(Me.Controls(0), CDettaglioMobile).RiallineaCampi()
        End If
        FM.Cursor = Cursors.Default
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub FDettaglioA_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Activated keeps DettaglioAttuale on the control of the window most recently activated.
        DettaglioAttuale = Me.Controls(0)
    End Sub
End Class
