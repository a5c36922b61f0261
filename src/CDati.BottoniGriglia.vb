' Handles clicks on buttons inside grid cells and vertical-grid rows: file, signature, image, URL,
' GPS position, phone, mail, action, tree, date and note editors. Most handlers get the grid view
' from the sender's Parent and read the focused row and column. They then either act at once or
' build a popup menu on FM. Menu builders all follow one order: reset the menu, add items whose
' ItemClick goes to PremoBottonePOPDaGriglia with an object array whose first element names the
' action, then show the menu at the mouse only if at least one item was added. Tree and date
' pickers are shared drop-downs kept in BoxAlbero and BoxData by key; each is told its parent
' before it is shown under the focused cell.
Imports DevExpress
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors
Imports System.Data.SqlClient
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraVerticalGrid.Rows
Imports System.Runtime.Remoting
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraGrid.Columns

Partial Friend Class CDati

    ''' <summary>
    ''' Builds the popup for a file cell. The file name lives in the companion column "file_" plus
    ''' the field name.
    ''' </summary>
    Private Sub ClickFile(sender As Object, e As EventArgs)

        Dim x As MouseEventArgs = e

        ' The sender is the cell's ButtonEdit, whose Parent is the GridControl, so MainView gives
        ' the GridView that owns the focused cell.
        Dim g As XtraGrid.Views.Grid.GridView = CType(CType(sender, XtraEditors.ButtonEdit).Parent, GridControl).MainView
        Dim dr As DataRow = g.GetDataRow(g.FocusedRowHandle)
        ' GetDataRow gives Nothing when the focused handle has no data row behind it, and then no
        ' menu is built.
        If IsNothing(dr) = True Then Exit Sub
        ' The column Tag carries the CCampoControllo that describes the field, including its name
        ' and editability.
        Dim c As CCampoControllo = g.FocusedColumn.Tag
        ' A DBNull file name is turned into "" so the string comparisons below work on text rather
        ' than DBNull; NN is set to True at the same time.
        If IsDBNull(dr("file_" + c.NomeCampo)) Then
            dr("file_" + c.NomeCampo) = ""
            dr("NN") = True
        End If
        FM.ResettaPopMenu()
        ' Load and delete are offered only when NT.NPER approves the field's Editabile value,
        ' while the save and open items below depend only on a file name being present.
        If NT.NPER(c.Editabile) Then
            AddHandler FM.AggiungiVocePopMenu(NT.TR("LOADFILE"), {"CARICAFILE", g}, My.Resources.Resources.apri22nero, True).ItemClick, AddressOf PremoBottonePOPDaGriglia
            If dr("file_" + c.NomeCampo) <> "" Then
                AddHandler FM.AggiungiVocePopMenu(NT.TR("DELETEFILE"), {"CANCELLAFILE", g}, My.Resources.Resources.cestino22nero, True).ItemClick, AddressOf PremoBottonePOPDaGriglia
            End If
        End If
        If dr("file_" + c.NomeCampo) <> "" Then
            ' The third array element tells the two EDITAFILE items apart: 0 for the SAVEFILEDIR
            ' item, 1 for the OPENFILE item.
            AddHandler FM.AggiungiVocePopMenu(NT.TR("SAVEFILEDIR"), {"EDITAFILE", g, 0}, My.Resources.Resources.edita22nero, True).ItemClick, AddressOf PremoBottonePOPDaGriglia
            AddHandler FM.AggiungiVocePopMenu(NT.TR("OPENFILE"), {"EDITAFILE", g, 1}, My.Resources.Resources.lens16, True).ItemClick, AddressOf PremoBottonePOPDaGriglia
        End If
        ' A read-only cell with no file adds nothing, so no empty menu appears.
        If FM.BottoniMenuPop.Count > 0 Then
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
            FM.PM.ShowPopup(Control.MousePosition)
        End If

    End Sub

    ''' <summary>
    ''' Offers only INSERTSIGNATURE, and only while the "thumb_" companion column is DBNull, with no
    ''' editability check.
    ''' </summary>
    Private Sub ClickFirma(sender As Object, e As EventArgs)

        Dim g As XtraGrid.Views.Grid.GridView = CType(CType(sender, XtraEditors.PictureEdit).Parent, GridControl).MainView
        Dim c As CCampoControllo = g.FocusedColumn.Tag
        Dim dr As DataRow = g.GetDataRow(g.FocusedRowHandle)
        If IsNothing(dr) = True Then Exit Sub
        FM.ResettaPopMenu()
        If IsDBNull(dr("thumb_" + c.NomeCampo)) Then
            AddHandler FM.AggiungiVocePopMenu(NT.TR("INSERTSIGNATURE"), {"INSERISCIFIRMA", g}, My.Resources.Resources.edita22nero, True).ItemClick, AddressOf PremoBottonePOPDaGriglia
        End If
        If FM.BottoniMenuPop.Count > 0 Then
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
            FM.PM.ShowPopup(Control.MousePosition)
        End If

    End Sub

    ''' <summary>
    ''' Works like ClickFile, but an image counts as present when the "thumb_" companion column is
    ''' not DBNull.
    ''' </summary>
    Private Sub ClickImmagine(sender As Object, e As EventArgs)

        Dim x As MouseEventArgs = e

        Dim g As XtraGrid.Views.Grid.GridView = CType(CType(sender, XtraEditors.PictureEdit).Parent, GridControl).MainView
        Dim c As CCampoControllo = g.FocusedColumn.Tag
        Dim dr As DataRow = g.GetDataRow(g.FocusedRowHandle)
        If IsNothing(dr) = True Then Exit Sub
        FM.ResettaPopMenu()
        If NT.NPER(c.Editabile) Then
            ' CARICAIM also passes the field descriptor c as a third element, which the other
            ' image items do not.
            AddHandler FM.AggiungiVocePopMenu(NT.TR("LOADIMAGE"), {"CARICAIM", g, c}, My.Resources.Resources.apri22nero, True).ItemClick, AddressOf PremoBottonePOPDaGriglia
            If IsDBNull(dr("thumb_" + c.NomeCampo)) = False Then
                AddHandler FM.AggiungiVocePopMenu(NT.TR("DELETEIMAGE"), {"CANCELLAIM", g}, My.Resources.Resources.cestino22nero, True).ItemClick, AddressOf PremoBottonePOPDaGriglia
            End If
        End If
        If IsDBNull(dr("thumb_" + c.NomeCampo)) = False Then
            AddHandler FM.AggiungiVocePopMenu(NT.TR("OPENIMAGE"), {"EDITAIM", g}, My.Resources.Resources.edita22nero, True).ItemClick, AddressOf PremoBottonePOPDaGriglia
        End If
        If FM.BottoniMenuPop.Count > 0 Then
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
            FM.PM.ShowPopup(Control.MousePosition)
        End If

    End Sub

    ''' <summary>
    ''' Opens the focused cell's text as a web address.
    ''' </summary>
    Public Sub BottoneURL(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)

        Dim g As XtraGrid.Views.Grid.GridView = CType(CType(sender, XtraEditors.ButtonEdit).Parent, GridControl).MainView
        Dim c As String = g.GetDataRow(g.FocusedRowHandle)(g.FocusedColumn.FieldName)
        Try
            If c = "" Then Exit Sub
            Dim u As Uri = Nothing
            If Uri.TryCreate(c, UriKind.Absolute, u) = False OrElse (u.Scheme <> Uri.UriSchemeHttp AndAlso u.Scheme <> Uri.UriSchemeHttps) Then
                If Uri.TryCreate("http://" + c, UriKind.Absolute, u) = False Then Throw New UriFormatException()
            End If
            Process.Start(u.AbsoluteUri)
        Catch ex As Exception
            ' Any failure, including the UriFormatException thrown above, is shown as an error
            ' message instead of escaping the handler.
            FM.VisualizzaErrore(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the GPS popup from two columns: the cell itself and its "dat_" companion.
    ''' </summary>
    Public Sub BottonePosizioneGeografica(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)

        Dim g As XtraGrid.Views.Grid.GridView = CType(CType(sender, XtraEditors.ButtonEdit).Parent, GridControl).MainView
        Dim dr As DataRow = g.GetDataRow(g.FocusedRowHandle)
        ' Ends the cell edit before the comparisons below run.
        g.CloseEditor()
        FM.ResettaPopMenu()
        ' With "dat_" empty, an empty cell gets only a REQUESTIGP text line and a filled cell gets
        ' a RECOVERGPS item. With "dat_" filled, both a PUNTOGPS item and a VISMAPPA item are
        ' offered.
        If dr(("dat_" + g.FocusedColumn.FieldName)) = "" Then
            If dr(g.FocusedColumn.FieldName) = "" Then
                FM.AggiungiTestoPopMenu(NT.TR("REQUESTIGP"), My.Resources.Resources.close32, True)
            Else
                AddHandler FM.AggiungiVocePopMenu(NT.TR("RECOVERGPS"), {"PUNTOGPS", g, g.FocusedColumn.Tag}, My.Resources.Resources.round32, True).ItemClick, AddressOf PremoBottonePOPDaGriglia
            End If
        Else
            AddHandler FM.AggiungiVocePopMenu(NT.TR(""), {"PUNTOGPS", g, g.FocusedColumn.Tag}, My.Resources.Resources.round32, True).ItemClick, AddressOf PremoBottonePOPDaGriglia
            AddHandler FM.AggiungiVocePopMenu(NT.TR("VIEWONMAP"), {"VISMAPPA", g, g.FocusedColumn.Tag}, My.Resources.Resources.world32, True).ItemClick, AddressOf PremoBottonePOPDaGriglia
        End If
        If FM.BottoniMenuPop.Count > 0 Then
            FM.PM.AddItems(FM.BottoniMenuPop.ToArray)
            FM.PM.ShowPopup(Control.MousePosition)
        End If

    End Sub

    ''' <summary>
    ''' Hands the cell's text to the shell as a "tel:" URI; an empty cell does nothing.
    ''' </summary>
    Public Sub BottoneInvioTelefono(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)

        Dim g As XtraGrid.Views.Grid.GridView = CType(CType(sender, XtraEditors.ButtonEdit).Parent, GridControl).MainView
        Dim c As String = g.GetDataRow(g.FocusedRowHandle)(g.FocusedColumn.FieldName)

        Try
            ' Any failure to start the handler is ignored, with no message.
            If c <> "" Then Process.Start("tel:" + c)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Sends mail to the address in the focused cell. The table name comes from the grid's
    ''' DataSource, so that source must be a DataTable.
    ''' </summary>
    Public Sub BottoneInvioMail(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)

        Dim g As XtraGrid.GridControl = CType(sender, XtraEditors.ButtonEdit).Parent
        Dim v As XtraGrid.Views.Grid.GridView = g.MainView
        Dim dr As DataRow = v.GetDataRow(v.FocusedRowHandle)
        Dim mail As String = dr(v.FocusedColumn.FieldName)
        ' On failure NT.InviaEmailBaseDaRiga reports through the Errore field, whose message is
        ' then shown.
        If NT.InviaEmailBaseDaRiga(CType(g.DataSource, DataTable).TableName, mail, dr, Errore) = False Then
            FM.VisualizzaErrore(Errore.MessaggioErrore)
        End If

    End Sub

    ''' <summary>
    ''' Acts only when the hyperlink sits in a VGridControl, whose focused row Tag holds the
    ''' CRigaVerticale passed on to NT.
    ''' </summary>
    Public Sub BottoneSceltaPulsante(sender As Object, e As EventArgs)

        Dim pa = CType(sender, XtraEditors.HyperLinkEdit).Parent
        If TypeOf pa Is VGridControl Then
            Dim rg As CRigaVerticale = CType(pa, VGridControl).FocusedRow.Tag
            NT.PulsanteAzioniPulsante(rg.Dettaglio, rg.Campo)
        End If

    End Sub

    ''' <summary>
    ''' Toggles the tree picker registered under the control's key, for a vertical grid row, a
    ''' CAlbero control or a grid cell.
    ''' </summary>
    Public Sub BottoneSceltaAlbero(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)

        Dim pa = CType(sender, XtraEditors.ButtonEdit).Parent

        If TypeOf pa Is VGridControl Then
            Dim rg As CRigaVerticale = CType(pa, VGridControl).FocusedRow.Tag
            If BoxAlbero.ContainsKey(rg.Chiave) Then
                BoxAlbero(rg.Chiave).ControlloPadre = rg
                If BoxAlbero(rg.Chiave).Contenitore.Visible = True Then
                    BoxAlbero(rg.Chiave).Contenitore.Close()
                Else
                    ' The picker is told the stored identifier from the "gguid_" companion field
                    ' before it opens, so it can preselect the current item.
                    BoxAlbero(rg.Chiave).SelezionaGGUID(rg.ElencoCampi("gguid_" + rg.Campo.NomeCampo)(False))
                    Dim v As VGridControl = CType(pa, VGridControl)
                    ' Searches the visible rows for the focused one to place the drop-down under
                    ' it. If none matches, the first visible row's rectangle is used.
                    Dim h = v.ViewInfo.RowsViewInfo
                    Dim x As Rectangle = h(0).RowRect
                    For Each i In h
                        If i.Row.Equals(v.FocusedRow) Then
                            x = i.RowRect
                            Exit For
                        End If
                    Next
                    BoxAlbero(rg.Chiave).Contenitore.Show(v.PointToScreen(New Point(x.Left, x.Bottom)))
                End If
            End If
        End If

        If TypeOf pa Is CAlbero Then
            Dim rg As CAlbero = CType(pa, CAlbero)
            If BoxAlbero.ContainsKey(rg.Chiave) Then
                BoxAlbero(rg.Chiave).ControlloPadre = rg
                If BoxAlbero(rg.Chiave).Contenitore.Visible = True Then
                    BoxAlbero(rg.Chiave).Contenitore.Close()
                Else
                    BoxAlbero(rg.Chiave).SelezionaGGUID(rg.ElencoCampi("gguid_" + rg.Campo.NomeCampo)(False))
                    ' The drop-down is widened to the text box only when the box is at least 350
                    ' pixels wide. A 420-pixel box gives 420, while a 300-pixel box leaves the
                    ' picker at its own width.
                    If rg.TextEdit1.Width >= 350 Then BoxAlbero(rg.Chiave).TableLayoutPanel1.Width = rg.TextEdit1.Width : BoxAlbero(rg.Chiave).Width = rg.TextEdit1.Width
                    BoxAlbero(rg.Chiave).Contenitore.Show(rg.TextEdit1.PointToScreen(New Point(0, rg.TextEdit1.Height)))
                End If
            End If
        End If

        ' In a grid the key is the Tag of the column's repository editor. This branch only opens
        ' the picker and never closes it.
        If TypeOf pa Is GridControl Then

            Dim g As XtraGrid.GridControl = pa
            Dim v As XtraGrid.Views.Grid.GridView = g.MainView
            Dim e1 As RepositoryItemButtonEdit = v.FocusedColumn.ColumnEdit
            Dim vi As GridViewInfo = v.GetViewInfo()
            If BoxAlbero.ContainsKey(e1.Tag) Then
                BoxAlbero(e1.Tag).TabellaPadre = v.Tag
                If BoxAlbero(e1.Tag).Contenitore.Visible = False Then
                    Dim r As DataRow = v.GetDataRow(v.FocusedRowHandle)
                    If IsNothing(r) = False Then
                        BoxAlbero(e1.Tag).SelezionaGGUID(r("gguid_" + v.FocusedColumn.FieldName))
                        ' RigaAttuale is set only when a data row exists, so without one it keeps
                        ' its earlier value.
                        BoxAlbero(e1.Tag).RigaAttuale = r
                    End If
                    Dim ri As Rectangle = vi.GetGridCellInfo(v.FocusedRowHandle, v.FocusedColumn).Bounds
                    BoxAlbero(e1.Tag).Contenitore.Show(g.PointToScreen(New Point(ri.Left, ri.Bottom)))
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Toggles the date picker keyed like the tree picker. Hiding it sets Visible to False rather
    ''' than calling Close.
    ''' </summary>
    Public Sub BottoneSceltaData(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)

        Dim ob As ButtonEdit = sender

        If TypeOf ob.Parent Is VGridControl Then
            Dim g As VGridControl = ob.Parent
            Dim rg As CRigaVerticale = CType(g.FocusedRow.Tag, CRigaVerticale)
            If BoxData.ContainsKey(rg.Chiave) Then
                If BoxData(rg.Chiave).Contenitore.Visible = False Then
                    BoxData(rg.Chiave).ControlloPadre = rg
                    ' Finds the focused row's rectangle as in BottoneSceltaAlbero, falling back to
                    ' the first visible row.
                    Dim h = g.ViewInfo.RowsViewInfo
                    Dim x As Rectangle = h(0).RowRect
                    For Each i In h
                        If i.Row.Equals(g.FocusedRow) Then
                            x = i.RowRect
                            Exit For
                        End If
                    Next
                    BoxData(rg.Chiave).Contenitore.Show(g.PointToScreen(New Point(x.Left, x.Bottom)))
                Else
                    BoxData(rg.Chiave).Contenitore.Visible = False
                End If
            End If
        End If

        If TypeOf ob.Parent Is GridControl Then

            Dim g As XtraGrid.GridControl = ob.Parent
            Dim v As XtraGrid.Views.Grid.GridView = g.MainView
            Dim e1 As RepositoryItemButtonEdit = v.FocusedColumn.ColumnEdit
            Dim vi As GridViewInfo = v.GetViewInfo()
            If BoxData.ContainsKey(e1.Tag) Then
                If BoxData(e1.Tag).Contenitore.Visible = False Then
                    BoxData(e1.Tag).TabellaPadre = v.Tag
                    ' RigaAttuale takes whatever GetDataRow returns, Nothing included.
                    BoxData(e1.Tag).RigaAttuale = v.GetDataRow(v.FocusedRowHandle)
                    Dim r As Rectangle = vi.GetGridCellInfo(v.FocusedRowHandle, v.FocusedColumn).Bounds
                    BoxData(e1.Tag).Contenitore.Show(g.PointToScreen(New Point(r.Left, r.Bottom)))
                Else
                    BoxData(e1.Tag).Contenitore.Visible = False
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Opens a new note editor for the focused grid cell each time, hosted in its own
    ''' ToolStripDropDown.
    ''' </summary>
    Public Sub BottoneRigaNote(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)

        Dim ob As ButtonEdit = sender

        If TypeOf ob.Parent Is XtraGrid.GridControl Then

            Dim g As XtraGrid.GridControl = ob.Parent
            Dim v As XtraGrid.Views.Grid.GridView = g.MainView
            Dim e1 As RepositoryItemButtonEdit = v.FocusedColumn.ColumnEdit
            Dim vi As GridViewInfo = v.GetViewInfo()

            ' The pending edit is ended and posted first, so the row value copied into the memo
            ' below is current.
            v.CloseEditor()
            v.PostEditor()

            Dim b As New CBoxNote
            Dim co As New ToolStripDropDown
            b.Contenitore = co
            ' The editor is sized to the column width, and the field name comes from the column
            ' Tag cast to CCampo.
            b.TableLayoutPanel1.Width = v.FocusedColumn.Width
            b.VistaGriglia = v
            Dim h As New ToolStripControlHost(b)
            co.Items.Add(h)
            b.MemoEdit1.Text = v.GetDataRow(v.FocusedRowHandle)(CType(v.FocusedColumn.Tag, CCampo).NomeCampo)
            Dim r As Rectangle = vi.GetGridCellInfo(v.FocusedRowHandle, v.FocusedColumn).Bounds
            b.Contenitore.Show(g.PointToScreen(New Point(r.Left, r.Bottom)))
            ' Focus is set after Show so typing goes straight into the memo.
            b.MemoEdit1.Focus()

        End If

    End Sub

End Class
