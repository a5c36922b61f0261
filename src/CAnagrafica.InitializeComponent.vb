Partial Friend Class CAnagrafica
    Inherits System.Windows.Forms.UserControl

    'Layout: barra (TableLayoutPanel10: titolo, Tabella/Zoom, Agenda, Nuovo, Azioni, Archivi), corpo (TableLayoutPanel2: pagine
    'e albero), riquadri dei totali (TableLayoutPanel7). Pagine: 1 tabella (+ mappa a fianco), 2 agenda, 3 mappa, 4 galleria, 5 filtri.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TableLayoutPanel1 = New TableLayoutPanel() : Me.TableLayoutPanel2 = New TableLayoutPanel()
        Me.TableLayoutPanel3 = New TableLayoutPanel() : Me.TableLayoutPanel4 = New TableLayoutPanel()
        Me.TableLayoutPanel5 = New TableLayoutPanel() : Me.TableLayoutPanel6 = New TableLayoutPanel()
        Me.TableLayoutPanel7 = New TableLayoutPanel() : Me.TableLayoutPanel8 = New TableLayoutPanel()
        Me.TableLayoutPanel9 = New TableLayoutPanel() : Me.TableLayoutPanel10 = New TableLayoutPanel()
        Me.TableLayoutPanel11 = New TableLayoutPanel()
        Me.Panel1 = New Panel() : Me.Label1 = New Label() : Me.Label2 = New Label()
        Me.PictureBox1 = New PictureBox()
        Me.HyperlinkLabelControl1 = New DevExpress.XtraEditors.HyperlinkLabelControl()
        Me.HyperlinkLabelControl2 = New DevExpress.XtraEditors.HyperlinkLabelControl()
        Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton() : Me.SimpleButton2 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton3 = New DevExpress.XtraEditors.SimpleButton() : Me.SimpleButton4 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton5 = New DevExpress.XtraEditors.SimpleButton()
        Me.XtraTabControl1 = New DevExpress.XtraTab.XtraTabControl()
        Me.XtraTabPage1 = New DevExpress.XtraTab.XtraTabPage() : Me.XtraTabPage2 = New DevExpress.XtraTab.XtraTabPage()
        Me.XtraTabPage3 = New DevExpress.XtraTab.XtraTabPage() : Me.XtraTabPage4 = New DevExpress.XtraTab.XtraTabPage()
        Me.XtraTabPage5 = New DevExpress.XtraTab.XtraTabPage()
        Me.SplitContainer1 = New SplitContainer()
        Me.SchedulerStorage1 = New DevExpress.XtraScheduler.SchedulerStorage()
        Me.schedulerControl1 = New DevExpress.XtraScheduler.SchedulerControl()
        Me.DateNavigator1 = New DevExpress.XtraScheduler.DateNavigator()
        Me.TextEdit1 = New DevExpress.XtraEditors.CheckedComboBoxEdit()
        Me.mapControl1 = New DevExpress.XtraMap.MapControl()
        Me.GrigliaGalleria = New DevExpress.XtraGrid.GridControl()
        Me.VistaGalleria = New DevExpress.XtraGrid.Views.Layout.LayoutView()
        Me.colPhoto = New DevExpress.XtraGrid.Columns.LayoutViewColumn() : Me.colCaption = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.layoutViewField_colPhoto = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.layoutViewField_colCaption = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewCard1 = New DevExpress.XtraGrid.Views.Layout.LayoutViewCard()
        Me.repositoryItemPictureEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit()
        Me.repositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.RepositoryItemMemoEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit()
        Me.zoomTrackBarControl1 = New DevExpress.XtraEditors.ZoomTrackBarControl()
        Me.Albero = New DevExpress.XtraTreeList.TreeList()
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.TreeListColumn2 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl() : Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl()
        Me.CheckEdit1 = New DevExpress.XtraEditors.CheckEdit()
        Me.DateEdit1 = New DevExpress.XtraEditors.DateEdit() : Me.DateEdit2 = New DevExpress.XtraEditors.DateEdit()
        Me.Timer1 = New Timer(Me.components)
        Me.SuspendLayout()
        For Each t As TableLayoutPanel In {TableLayoutPanel1, TableLayoutPanel2, TableLayoutPanel3, TableLayoutPanel4, TableLayoutPanel5, TableLayoutPanel6,
                TableLayoutPanel7, TableLayoutPanel8, TableLayoutPanel9, TableLayoutPanel10, TableLayoutPanel11}
            t.Dock = DockStyle.Fill : t.Margin = New Padding(0)
        Next
        'Barra: titolo e collegamenti (Nuovo, Importa), poi i pulsanti; le colonne 3 e 5 sono regolate da Inizializza
        Me.Label1.AutoSize = True : Me.Label1.Location = New Point(10, 8) : Me.Label1.Font = New Font("Calibri", 18.0!)
        Me.Label2.AutoSize = True : Me.Label2.Location = New Point(200, 14) : Me.Label2.Font = New Font("Calibri", 12.0!) : Me.Label2.ForeColor = Color.Gray
        Me.PictureBox1.Size = New Size(24, 24) : Me.PictureBox1.SizeMode = PictureBoxSizeMode.Zoom : Me.PictureBox1.Cursor = Cursors.Hand
        Me.HyperlinkLabelControl1.AutoSize = True : Me.HyperlinkLabelControl2.AutoSize = True
        Me.TableLayoutPanel9.ColumnCount = 3 : Me.TableLayoutPanel9.RowCount = 1
        Me.TableLayoutPanel9.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel9.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
        Me.TableLayoutPanel9.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
        Me.TableLayoutPanel9.Controls.Add(Me.PictureBox1, 0, 0)
        Me.TableLayoutPanel9.Controls.Add(Me.HyperlinkLabelControl1, 1, 0)
        Me.TableLayoutPanel9.Controls.Add(Me.HyperlinkLabelControl2, 2, 0)
        Me.TableLayoutPanel9.Dock = DockStyle.Bottom : Me.TableLayoutPanel9.Height = 30
        Me.Panel1.Controls.Add(Me.TableLayoutPanel9)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = DockStyle.Fill
        Me.SimpleButton3.Visible = False : Me.SimpleButton4.Visible = False
        Me.TableLayoutPanel10.ColumnCount = 6 : Me.TableLayoutPanel10.RowCount = 1
        Me.TableLayoutPanel10.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0!))
        For i As Integer = 1 To 5
            Me.TableLayoutPanel10.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 100.0!))
        Next
        Me.TableLayoutPanel10.Controls.Add(Me.Panel1, 0, 0)
        Dim n As Integer = 1
        For Each b As DevExpress.XtraEditors.SimpleButton In {SimpleButton3, SimpleButton4, SimpleButton2, SimpleButton1, SimpleButton5}
            b.Dock = DockStyle.Fill : b.Margin = New Padding(0, 20, 5, 8)
            Me.TableLayoutPanel10.Controls.Add(b, n, 0) : n += 1
        Next
        'Pagina 1: tabella (CTabella1 e' aggiunta da New nel Panel1) e mappa nel Panel2
        Me.SplitContainer1.Dock = DockStyle.Fill
        Me.XtraTabPage1.Controls.Add(Me.SplitContainer1)
        'Pagina 2: agenda (navigatore date, utenti, calendario)
        Me.TextEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo), New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Ellipsis)})
        Me.TextEdit1.Dock = DockStyle.Fill
        Me.schedulerControl1.Dock = DockStyle.Fill
        Me.schedulerControl1.Storage = Me.SchedulerStorage1
        Me.DateNavigator1.SchedulerControl = Me.schedulerControl1
        Me.TableLayoutPanel11.RowCount = 2 : Me.TableLayoutPanel11.ColumnCount = 1
        Me.TableLayoutPanel11.RowStyles.Add(New RowStyle(SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel11.RowStyles.Add(New RowStyle(SizeType.Percent, 100.0!))
        Me.TableLayoutPanel11.Controls.Add(Me.TextEdit1, 0, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.schedulerControl1, 0, 1)
        Me.TableLayoutPanel3.ColumnCount = 2 : Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 240.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.DateNavigator1, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.TableLayoutPanel11, 1, 0)
        Me.XtraTabPage2.Controls.Add(Me.TableLayoutPanel3)
        'Pagina 3: mappa con lo strato delle mappe ("TilesLayer") e quello dei punti ("punti")
        Me.mapControl1.Layers.Add(New DevExpress.XtraMap.ImageTilesLayer With {.Name = "TilesLayer"})
        Me.mapControl1.Layers.Add(New DevExpress.XtraMap.VectorItemsLayer With {.Name = "punti"})
        Me.mapControl1.Dock = DockStyle.Fill
        Me.TableLayoutPanel6.Controls.Add(Me.mapControl1)
        Me.XtraTabPage3.Controls.Add(Me.TableLayoutPanel6)
        'Pagina 4: galleria (zoom e schede)
        Me.colPhoto.Name = "colPhoto" : Me.colCaption.Name = "colCaption"
        Me.GrigliaGalleria.MainView = Me.VistaGalleria
        Me.GrigliaGalleria.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.VistaGalleria})
        Me.GrigliaGalleria.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.repositoryItemPictureEdit1, Me.repositoryItemTextEdit1, Me.RepositoryItemMemoEdit1})
        Me.GrigliaGalleria.Dock = DockStyle.Fill
        Me.VistaGalleria.GridControl = Me.GrigliaGalleria
        Me.VistaGalleria.CardMinSize = New Size(200, 150)
        Me.zoomTrackBarControl1.Dock = DockStyle.Fill
        Me.TableLayoutPanel5.RowCount = 2 : Me.TableLayoutPanel5.ColumnCount = 1
        Me.TableLayoutPanel5.RowStyles.Add(New RowStyle(SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel5.RowStyles.Add(New RowStyle(SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.zoomTrackBarControl1, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.GrigliaGalleria, 0, 1)
        Me.XtraTabPage4.Controls.Add(Me.TableLayoutPanel5)
        'Pagina 5: filtri per data
        Me.PanelControl2.Controls.Add(Me.DateEdit2) : Me.PanelControl2.Controls.Add(Me.DateEdit1) : Me.PanelControl2.Controls.Add(Me.CheckEdit1)
        Me.DateEdit1.Location = New Point(10, 40) : Me.DateEdit2.Location = New Point(10, 70)
        Me.PanelControl1.Dock = DockStyle.Fill : Me.PanelControl2.Dock = DockStyle.Fill
        Me.TableLayoutPanel8.ColumnCount = 2
        Me.TableLayoutPanel8.Controls.Add(Me.PanelControl1, 0, 0)
        Me.TableLayoutPanel8.Controls.Add(Me.PanelControl2, 1, 0)
        Me.XtraTabPage5.Controls.Add(Me.TableLayoutPanel8)
        Me.XtraTabControl1.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPage1, Me.XtraTabPage2, Me.XtraTabPage3, Me.XtraTabPage4, Me.XtraTabPage5})
        Me.XtraTabControl1.Dock = DockStyle.Fill
        'Albero (colonna 1 del corpo, larga 0 finche' non serve)
        Me.TreeListColumn1.Caption = "nodename" : Me.TreeListColumn1.FieldName = "nodename" : Me.TreeListColumn1.Visible = True : Me.TreeListColumn1.VisibleIndex = 0
        Me.TreeListColumn2.Caption = "gguid" : Me.TreeListColumn2.FieldName = "gguid"
        Me.Albero.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1, Me.TreeListColumn2})
        Me.Albero.Dock = DockStyle.Fill
        Me.TableLayoutPanel4.Controls.Add(Me.Albero)
        Me.TableLayoutPanel2.ColumnCount = 2 : Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 300.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.XtraTabControl1, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel4, 1, 0)
        'Riquadri dei totali: 5 colonne riempite da destra
        Me.TableLayoutPanel7.ColumnCount = 5 : Me.TableLayoutPanel7.RowCount = 1
        For i As Integer = 1 To 5
            Me.TableLayoutPanel7.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 20.0!))
        Next
        Me.TableLayoutPanel1.ColumnCount = 1 : Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Absolute, 70.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel10, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel7, 0, 2)
        Me.Timer1.Interval = 1000
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "CAnagrafica"
        Me.Size = New Size(900, 600)
        AddHandler Me.SimpleButton1.Click, AddressOf SimpleButton1_Click
        AddHandler Me.SimpleButton2.Click, AddressOf SimpleButton2_Click
        AddHandler Me.SimpleButton3.Click, AddressOf SimpleButton3_Click
        AddHandler Me.SimpleButton4.Click, AddressOf SimpleButton4_Click
        AddHandler Me.SimpleButton5.Click, AddressOf SimpleButton5_Click
        AddHandler Me.PictureBox1.Click, AddressOf PictureBox1_Click
        AddHandler Me.HyperlinkLabelControl1.Click, AddressOf HyperlinkLabelControl1_Click
        AddHandler Me.TextEdit1.EditValueChanged, AddressOf TextEdit1_EditValueChanged
        AddHandler Me.TextEdit1.ButtonPressed, AddressOf TextEdit1_ButtonPressed
        AddHandler Me.Albero.NodeCellStyle, AddressOf AlberoN_NodeCellStyle
        AddHandler Me.Albero.MouseLeave, AddressOf AlberoN_MouseLeave
        AddHandler Me.Albero.MouseMove, AddressOf AlberoN_MouseMove
        AddHandler Me.Albero.Click, AddressOf Albero_Click
        AddHandler Me.schedulerControl1.AllowAppointmentDelete, AddressOf schedulerControl_AllowAppointmentDelete
        AddHandler Me.schedulerControl1.AppointmentDrop, AddressOf schedulerControl_AppointmentDrop
        AddHandler Me.schedulerControl1.AppointmentResized, AddressOf schedulerControl_AppointmentResized
        AddHandler Me.schedulerControl1.EditAppointmentFormShowing, AddressOf schedulerControl_EditAppointmentFormShowing
        AddHandler Me.schedulerControl1.QueryWorkTime, AddressOf schedulerControl_QueryWorkTime
        AddHandler Me.schedulerControl1.PopupMenuShowing, AddressOf schedulerControl_PopupMenuShowing
        AddHandler Me.schedulerControl1.AppointmentViewInfoCustomizing, AddressOf schedulerControl1_AppointmentViewInfoCustomizing
        AddHandler Me.schedulerControl1.DoubleClick, AddressOf schedulerControl1_DoubleClick
        AddHandler Me.mapControl1.MapItemDoubleClick, AddressOf mapControl1_MapItemDoubleClick
        AddHandler Me.mapControl1.DrawMapItem, AddressOf mapControl1_DrawMapItem
        AddHandler Me.mapControl1.MouseMove, AddressOf mapControl1_MouseMove
        AddHandler Me.VistaGalleria.DoubleClick, AddressOf VistaGalleria_DoubleClick
        AddHandler Me.VistaGalleria.MouseDown, AddressOf VistaGalleria_MouseDown
        AddHandler Me.zoomTrackBarControl1.EditValueChanged, AddressOf ZoomTrackBarControl1_EditValueChanged
        Me.ResumeLayout(False)
    End Sub
End Class
