' Lua-facing wrappers, exposed to MoonSharp scripts, over a DataTable-backed DevExpress grid, a
' dialog of typed input fields, an XML DOM, the shared error state and a notification record. In
' FormTable, each add*column method creates a typed DataColumn in Tabella and a matching
' GridColumn in f.CTabella1.VistaGriglia, then rebinds the grid, so columns must exist before rows
' are added with adddatarow and read back with getrows. DataForm creates its FSceltaSuVGriglia on
' the first addfield* or show call and passes date fields to and from scripts as epoch seconds.
' XMLDocument, XMLElement and XMLAttribute hand out wrappers around live System.Xml nodes, so a
' change made through any wrapper acts on the same document. Notification keeps the template id
' and keys in private fields and copies them into Notifica.Parametri under IDTEMP and VALTEMP.
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports System.IO
Imports System.Xml

Partial Class CLUA
    Partial Friend Class FormTable
        ''' <summary>
        ''' Adds a DateTime column shown with the short time pattern "t", so only the time of day
        ''' appears. If fieldname already exists in Tabella, the call does nothing and the existing
        ''' column keeps its settings. The grid column goes at the right end because its
        ''' VisibleIndex is the current column count: with 3 columns it gets index 3.
        ''' </summary>
        Public Sub addhourcolumn(ByVal fieldname As String, ByVal caption As String, ByVal width As Integer, ByVal visible As Boolean, editable As Boolean)
            If Tabella.Columns.Contains(fieldname) = True Then Exit Sub
            Dim nuovacolonna As New DataColumn
            nuovacolonna.ColumnName = fieldname
            nuovacolonna.DataType = Type.GetType("System.DateTime")
            ' The DataColumn is added before the GridColumn, so the FieldName set below already
            ' matches a column of Tabella when the grid is rebound.
            Tabella.Columns.Add(nuovacolonna) 'aggiungo la colonna alla tabella blank
            Dim VC As New DevExpress.XtraGrid.Columns.GridColumn
            VC.FieldName = fieldname
            VC.Caption = caption
            VC.VisibleIndex = f.CTabella1.VistaGriglia.Columns.Count
            VC.Width = width
            VC.Visible = visible
            VC.OptionsColumn.AllowEdit = editable
            ' UseTextOptions must be True for the header's WordWrap setting to apply, so long
            ' captions wrap within the given width instead of being cut off.
            VC.AppearanceHeader.Options.UseTextOptions = True
            VC.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            VC.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
            VC.DisplayFormat.FormatString = "t"
            f.CTabella1.VistaGriglia.Columns.Add(VC)
            ' Reassigning DataSource rebinds the grid after every schema change; because
            ' clearcolumns replaces Tabella with a new object, the binding must always be pointed
            ' at the current instance.
            f.CTabella1.VistaGriglia.GridControl.DataSource = Tabella
        End Sub

        ''' <summary>
        ''' Same steps as addhourcolumn, except the display pattern is "d" (short date), so the time
        ''' part is hidden even though the DateTime column still stores it.
        ''' </summary>
        Public Sub adddatecolumn(ByVal fieldname As String, ByVal caption As String, ByVal width As Integer, ByVal visible As Boolean, editable As Boolean)
            If Tabella.Columns.Contains(fieldname) = True Then Exit Sub
            Dim nuovacolonna As New DataColumn
            nuovacolonna.ColumnName = fieldname
            nuovacolonna.DataType = Type.GetType("System.DateTime")
            Tabella.Columns.Add(nuovacolonna) 'aggiungo la colonna alla tabella blank
            Dim VC As New DevExpress.XtraGrid.Columns.GridColumn
            VC.FieldName = fieldname
            VC.Caption = caption
            VC.VisibleIndex = f.CTabella1.VistaGriglia.Columns.Count
            VC.Width = width
            VC.Visible = visible
            VC.OptionsColumn.AllowEdit = editable
            VC.AppearanceHeader.Options.UseTextOptions = True
            VC.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            VC.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
            VC.DisplayFormat.FormatString = "d"
            f.CTabella1.VistaGriglia.Columns.Add(VC)
            f.CTabella1.VistaGriglia.GridControl.DataSource = Tabella
        End Sub
        ''' <summary>
        ''' Stores the flag as Int32, not Boolean. The check editor maps checked to 1 and unchecked
        ''' to 0, so script code reading or writing this column works with those integers.
        ''' </summary>
        Public Sub addcheckcolumn(ByVal fieldname As String, ByVal caption As String, ByVal width As Integer, ByVal visible As Boolean, editable As Boolean)
            If Tabella.Columns.Contains(fieldname) = True Then Exit Sub
            Dim nuovacolonna As New DataColumn
            nuovacolonna.ColumnName = fieldname
            nuovacolonna.DataType = Type.GetType("System.Int32")
            Tabella.Columns.Add(nuovacolonna) 'aggiungo la colonna alla tabella blank
            Dim VC As New DevExpress.XtraGrid.Columns.GridColumn
            VC.FieldName = fieldname
            VC.Caption = caption
            VC.VisibleIndex = f.CTabella1.VistaGriglia.Columns.Count
            VC.Width = width
            VC.Visible = visible
            VC.AppearanceHeader.Options.UseTextOptions = True
            VC.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            Dim check As New RepositoryItemCheckEdit
            check.ValueChecked = 1
            check.ValueUnchecked = 0
            VC.ColumnEdit = check
            ' AllowEdit is set after the editor is attached; with editable False the check box is
            ' still drawn but cannot be toggled.
            VC.OptionsColumn.AllowEdit = editable
            f.CTabella1.VistaGriglia.Columns.Add(VC)
            f.CTabella1.VistaGriglia.GridControl.DataSource = Tabella
        End Sub
        ''' <summary>
        ''' Double column edited with a calculator editor whose numeric mask is "c" plus precision,
        ''' and the mask is reused for display, so precision 2 gives "c2". With sum True the footer
        ''' is turned on and a Sum summary is formatted as "{0:c2}", so the total uses the same
        ''' currency format as the cells.
        ''' </summary>
        Public Sub addcurrencycolumn(ByVal fieldname As String, ByVal caption As String, ByVal width As Integer, ByVal visible As Boolean, ByVal precision As Integer, ByVal sum As Boolean, editable As Boolean)
            If Tabella.Columns.Contains(fieldname) = True Then Exit Sub
            Dim nuovacolonna As New DataColumn
            nuovacolonna.ColumnName = fieldname
            nuovacolonna.DataType = Type.GetType("System.Double")
            Tabella.Columns.Add(nuovacolonna) 'aggiungo la colonna alla tabella blank
            Dim VC As New DevExpress.XtraGrid.Columns.GridColumn
            VC.FieldName = fieldname
            VC.Caption = caption
            VC.VisibleIndex = f.CTabella1.VistaGriglia.Columns.Count
            VC.Width = width
            VC.Visible = visible
            VC.OptionsColumn.AllowEdit = editable
            VC.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
            VC.AppearanceHeader.Options.UseTextOptions = True
            VC.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            Dim Valuta As New RepositoryItemCalcEdit
            Valuta.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
            Valuta.Mask.EditMask = "c" & precision.ToString
            Valuta.Precision = precision
            Valuta.Mask.UseMaskAsDisplayFormat = True
            VC.ColumnEdit = Valuta
            If sum = True Then
                ' ShowFooter applies to the whole view, not one column; nothing in this class
                ' turns it off again, so it stays on even after clearcolumns.
                f.CTabella1.VistaGriglia.OptionsView.ShowFooter = True
                VC.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum
                VC.SummaryItem.FieldName = fieldname
                VC.SummaryItem.DisplayFormat = "{0:" & Valuta.Mask.EditMask & "}"
            End If
            f.CTabella1.VistaGriglia.Columns.Add(VC)
            f.CTabella1.VistaGriglia.GridControl.DataSource = Tabella
        End Sub
        ''' <summary>
        ''' Same as addcurrencycolumn, but the mask is "n" plus precision: precision 3 gives "n3", a
        ''' grouped number with three decimals and no currency symbol, in both the cells and the
        ''' footer sum.
        ''' </summary>
        Public Sub addnumbercolumn(ByVal fieldname As String, ByVal caption As String, ByVal width As Integer, ByVal visible As Boolean, ByVal precision As Integer, ByVal sum As Boolean, editable As Boolean)
            If Tabella.Columns.Contains(fieldname) = True Then Exit Sub
            Dim nuovacolonna As New DataColumn
            nuovacolonna.ColumnName = fieldname
            nuovacolonna.DataType = Type.GetType("System.Double")
            Tabella.Columns.Add(nuovacolonna) 'aggiungo la colonna alla tabella blank
            Dim VC As New DevExpress.XtraGrid.Columns.GridColumn
            VC.FieldName = fieldname
            VC.Caption = caption
            VC.VisibleIndex = f.CTabella1.VistaGriglia.Columns.Count
            VC.Width = width
            VC.Visible = visible
            VC.OptionsColumn.AllowEdit = editable
            VC.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
            VC.AppearanceHeader.Options.UseTextOptions = True
            VC.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            Dim Valuta As New RepositoryItemCalcEdit
            Valuta.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
            Valuta.Mask.EditMask = "n" & precision.ToString
            Valuta.Precision = precision
            Valuta.Mask.UseMaskAsDisplayFormat = True
            VC.ColumnEdit = Valuta
            If sum = True Then
                f.CTabella1.VistaGriglia.OptionsView.ShowFooter = True
                VC.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum
                VC.SummaryItem.FieldName = fieldname
                VC.SummaryItem.DisplayFormat = "{0:" & Valuta.Mask.EditMask & "}"
            End If
            f.CTabella1.VistaGriglia.Columns.Add(VC)
            f.CTabella1.VistaGriglia.GridControl.DataSource = Tabella
        End Sub
        ''' <summary>
        ''' String column with no custom editor or format, so the grid uses its default text editing
        ''' and display.
        ''' </summary>
        Public Sub addtextcolumn(ByVal fieldname As String, ByVal caption As String, ByVal width As Integer, ByVal visible As Boolean, editable As Boolean)
            If Tabella.Columns.Contains(fieldname) = True Then Exit Sub
            Dim nuovacolonna As New DataColumn
            nuovacolonna.ColumnName = fieldname
            nuovacolonna.DataType = Type.GetType("System.String")
            Tabella.Columns.Add(nuovacolonna) 'aggiungo la colonna alla tabella blank
            Dim VC As New DevExpress.XtraGrid.Columns.GridColumn
            VC.FieldName = fieldname
            VC.Caption = caption
            VC.VisibleIndex = f.CTabella1.VistaGriglia.Columns.Count
            VC.Width = width
            VC.Visible = visible
            VC.OptionsColumn.AllowEdit = editable
            VC.AppearanceHeader.Options.UseTextOptions = True
            VC.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            f.CTabella1.VistaGriglia.Columns.Add(VC)
            f.CTabella1.VistaGriglia.GridControl.DataSource = Tabella
        End Sub
        ''' <summary>
        ''' Removes every row but keeps the schema; Rows.Clear drops rows outright rather than
        ''' marking them Deleted, so countrows returns 0 afterwards.
        ''' </summary>
        Public Sub clearrows()
            Tabella.Rows.Clear()
            f.CTabella1.VistaGriglia.GridControl.DataSource = Tabella
        End Sub
        ''' <summary>
        ''' Removes the grid columns and swaps Tabella for a fresh DataTable, which also discards
        ''' every row. The add*column methods must be called again before adddatarow, because the
        ''' new table has no columns.
        ''' </summary>
        Public Sub clearcolumns()
            f.CTabella1.VistaGriglia.Columns.Clear()
            Tabella = New System.Data.DataTable
            f.CTabella1.VistaGriglia.GridControl.DataSource = Tabella
        End Sub
        ''' <summary>
        ''' Wraps the row produced by DB.AggiungiRigaVuota in this program's DataRow type (not
        ''' System.Data.DataRow). It then fills gguid, utc, tidc, NN and CC, but only those that
        ''' Tabella actually has, so a table built only with add*column calls gets only the columns
        ''' the script defined.
        ''' </summary>
        Public Function adddatarow() As DataRow
            Dim riga As New DataRow
            riga.Riga = DB.AggiungiRigaVuota(NT.Sistema, Tabella, Errore)
            ' Each optional column is checked by name before it is written, because assigning to a
            ' column the table lacks would throw.
            If Tabella.Columns.Contains("gguid") Then riga.Riga("gguid") = DB.GGUIDCORTO
            If Tabella.Columns.Contains("utc") Then riga.Riga("utc") = NT.Sistema.NomeUtente
            If Tabella.Columns.Contains("tidc") Then riga.Riga("tidc") = NT.NTID
            If Tabella.Columns.Contains("NN") Then riga.Riga("NN") = True
            If Tabella.Columns.Contains("CC") Then riga.Riga("CC") = 0
            Return riga
        End Function
        ''' <summary>
        ''' Counts rows whose state is not Deleted, because rows removed with Delete stay in Rows
        ''' until changes are accepted. For example, 5 rows with 2 deleted gives 3. Returns 0 when
        ''' Tabella is Nothing.
        ''' </summary>
        Public Function countrows() As Single
            If IsNothing(Tabella) Then Return 0
            Dim i As Single = 0
            For Each riga As System.Data.DataRow In Tabella.Rows
                If riga.RowState = DataRowState.Deleted Then
                Else
                    i += 1
                End If
            Next
            Return i
        End Function
        Public Function getrows() As List(Of DataRow)
            ' Ending the active cell editor first ensures that a value still being typed in the
            ' grid reaches Tabella before the rows are read.
            f.CTabella1.VistaGriglia.CloseEditor()
            f.CTabella1.VistaGriglia.PostEditor()
            Dim lista As New List(Of DataRow)
            If IsNothing(Tabella) = False Then
                ' Deleted rows are skipped, as in countrows, so the list length matches
                ' countrows(). Each wrapper holds Tabella.TableName and the live row, so edits
                ' made through it change Tabella directly.
                For Each riga As System.Data.DataRow In Tabella.Rows
                    If riga.RowState = DataRowState.Deleted Then
                    Else
                        Dim r As New DataRow
                        r.tablename = Tabella.TableName
                        r.Riga = riga
                        lista.Add(r)
                    End If
                Next
            End If
            Return lista
        End Function
    End Class
    ''' <summary>
    ''' Builder for a modal dialog of typed fields. The addfield* calls add rows to the form, show
    ''' displays it, and getvalue reads the results afterwards. Date fields cross to scripts as
    ''' whole seconds counted from the Start value used in the code, with no time-zone adjustment.
    ''' </summary>
    <MoonSharp.Interpreter.MoonSharpUserData()> Friend Class DataForm
        ''' <summary>
        ''' Stays Nothing until the first addfield* or show call; before that, setvalue does nothing
        ''' and getvalue returns Nothing.
        ''' </summary>
        Private f As FSceltaSuVGriglia = Nothing
        ''' <summary>
        ''' Applied to the form each time show runs; the default is 200 until setheight is called.
        ''' </summary>
        Private _height As Object = 200
        ''' <summary>
        ''' Set by show from the form's ChiusoConX; it keeps its initial True until show has run at
        ''' least once.
        ''' </summary>
        Public closewithx As Boolean = True
        Private _title As String = "dataform"
        Public Sub setheight(height As Integer)
            _height = height
        End Sub
        ''' <summary>
        ''' For a Data field, a string is stored only if IsDate accepts it and is otherwise ignored
        ''' without error. Any other value is treated as epoch seconds, so 86400 becomes the day
        ''' after the start at midnight. Fields of other types receive the value unchanged.
        ''' </summary>
        Public Sub setvalue(tag As String, value As Object)
            If IsNothing(f) Then Exit Sub
            If f.TipoCampoRiga(tag) = FSceltaSuVGriglia.TipoRiga.Data Then
                If TypeOf value Is String Then
                    If IsDate(value) Then
                        f.Valore(tag) = value
                    End If
                Else
                    ' Lua numbers arrive as Double, so this conversion keeps any fractional
                    ' seconds, which AddSeconds then applies.
                    Dim val As Double = value
                    Dim Start As Date = New Date(1970, 1, 1, 0, 0, 0, 0)
                    Dim d As Date = Start.AddSeconds(val)
                    f.Valore(tag) = d
                End If
            Else
                f.Valore(tag) = value
            End If
        End Sub
        ''' <summary>
        ''' For Data fields, returns the whole seconds between the epoch start and the stored
        ''' DateTime, computed with DateDiff. A field set with setvalue(tag, 3600) therefore reads
        ''' back as 3600. Other field types return the stored value as it is.
        ''' </summary>
        Public Function getvalue(tag As String) As Object
            If IsNothing(f) Then Return Nothing
            Dim val As Object = f.Valore(tag)
            If f.TipoCampoRiga(tag) = FSceltaSuVGriglia.TipoRiga.Data Then
                Dim d As DateTime = CType(val, DateTime)
                d.IsDaylightSavingTime()
                Return DateDiff(DateInterval.Second, New Date(1970, 1, 1), d)
            Else
                Return val
            End If
        End Function
        ''' <summary>
        ''' Creates the form on first use, adds a field whose choices are values, then sets its
        ''' starting value. defaultvalue is assigned as given and is not checked against the list.
        ''' </summary>
        Public Sub addfieldlist(caption As String, tag As String, values As List(Of String), defaultvalue As Object)
            If IsNothing(f) Then f = New FSceltaSuVGriglia
            f.AggiungiRigaElenco(caption, tag, values)
            f.Valore(tag) = defaultvalue
        End Sub
        Public Sub addfieldnumber(caption As String, tag As String, defaultvalue As Object)
            If IsNothing(f) Then f = New FSceltaSuVGriglia
            f.AggiungiRiga(caption, tag, FSceltaSuVGriglia.TipoRiga.Numero)
            f.Valore(tag) = defaultvalue
        End Sub
        Public Sub addfieldinteger(caption As String, tag As String, defaultvalue As Object)
            If IsNothing(f) Then f = New FSceltaSuVGriglia
            f.AggiungiRiga(caption, tag, FSceltaSuVGriglia.TipoRiga.NumeroInteroSegno)
            f.Valore(tag) = defaultvalue
        End Sub
        ''' <summary>
        ''' A defaultvalue of Nothing means today; any other value is read as epoch seconds. In both
        ''' cases the time is cut to midnight: 90000 seconds (one day plus one hour) becomes the
        ''' next day at 00:00, so getvalue returns 86400.
        ''' </summary>
        Public Sub addfielddate(caption As String, tag As String, defaultvalue As Object)
            If IsNothing(f) Then f = New FSceltaSuVGriglia
            f.AggiungiRiga(caption, tag, FSceltaSuVGriglia.TipoRiga.Data)
            Dim d As DateTime = Now
            If Not IsNothing(defaultvalue) Then
                Dim val As Double = defaultvalue
                Dim Start As Date = New Date(1970, 1, 1, 0, 0, 0, 0)
                d = Start.AddSeconds(val)
            End If
            d = New Date(d.Year, d.Month, d.Day, 0, 0, 0)
            d.IsDaylightSavingTime()
            f.Valore(tag) = d
        End Sub
        Public Sub addfieldtext(caption As String, tag As String, defaultvalue As Object)
            If IsNothing(f) Then f = New FSceltaSuVGriglia
            f.AggiungiRiga(caption, tag, FSceltaSuVGriglia.TipoRiga.Testo)
            f.Valore(tag) = defaultvalue
        End Sub
        ''' <summary>
        ''' Height and title are applied on every call, so setheight and settitle take effect only
        ''' if called before show. ShowDialog blocks the script until the dialog closes, and only
        ''' then is closewithx updated.
        ''' </summary>
        Public Sub show()
            If IsNothing(f) Then f = New FSceltaSuVGriglia
            f.Height = _height
            f.Text = _title
            f.TopLevel = True
            f.ShowDialog()
            closewithx = f.ChiusoConX
        End Sub
        Public Sub settitle(title As String)
            _title = title
        End Sub
    End Class
    ''' <summary>
    ''' Wraps one System.Xml.XmlDocument that is assigned from outside through Documento. Every
    ''' member uses it directly, so calling any of them while Documento is Nothing raises
    ''' NullReferenceException.
    ''' </summary>
    <MoonSharp.Interpreter.MoonSharpUserData()> Friend Class XMLDocument
        Public Documento As System.Xml.XmlDocument = Nothing
        Public Function text() As String
            Return Documento.OuterXml
        End Function
        ''' <summary>
        ''' Saves the document into memory and returns the bytes Base64-encoded. These bytes follow
        ''' Save's serialization, which can differ from text's OuterXml in formatting and in the
        ''' declared encoding.
        ''' </summary>
        Public Function xmlbase64() As String
            Dim message As String = ""
            Dim stream As MemoryStream = New MemoryStream()
            Documento.Save(stream)
            Dim results() As Byte = stream.ToArray()
            message = Convert.ToBase64String(stream.ToArray())
            Return message
        End Function
        ''' <summary>
        ''' This overload adds a processing instruction at document level, such as target
        ''' "xml-stylesheet" with its data string, after any nodes already present.
        ''' </summary>
        Public Sub appendchild(target As String, data As String)
            Documento.AppendChild(Documento.CreateProcessingInstruction(target, data))
        End Sub
        ''' <summary>
        ''' Creates a namespaced attribute and also sets its value to the url argument. The
        ''' attribute is not attached anywhere until it is passed to XMLElement.appendattribute.
        ''' </summary>
        Public Function createattribute(prefix As String, attributename As String, url As String) As XMLAttribute
            Dim attributo = Documento.CreateAttribute(prefix, attributename, url)
            attributo.Value = url
            Dim xmlattr As New XMLAttribute
            xmlattr.attributo = attributo
            Return xmlattr
        End Function
        Public Function createattribute(attributename As String) As XMLAttribute
            Dim attributo = Documento.CreateAttribute(attributename)
            Dim xmlattr As New XMLAttribute
            xmlattr.attributo = attributo
            Return xmlattr
        End Function
        Public Sub appendchild(element As XMLElement)
            Documento.AppendChild(element.elemento)
        End Sub
        ''' <summary>
        ''' Searches the descendants of the root element, not the root itself, and returns the first
        ''' match in document order, or Nothing when there is none. The document must already have a
        ''' root element.
        ''' </summary>
        Public Function getelementbyname(elementname As String) As XMLElement
            Dim lista As XmlNodeList = Documento.DocumentElement.GetElementsByTagName(elementname)
            For Each nodo As System.Xml.XmlElement In lista
                Dim el As New XMLElement
                el.elemento = nodo
                Return el
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Like getelementbyname but returns every match in document order; the list is empty, not
        ''' Nothing, when none is found.
        ''' </summary>
        Public Function getelementsbyname(elementname As String) As List(Of XMLElement)
            Dim lista As XmlNodeList = Documento.DocumentElement.GetElementsByTagName(elementname)
            Dim l As New List(Of XMLElement)
            For Each nodo As System.Xml.XmlElement In lista
                Dim el As New XMLElement
                el.elemento = nodo
                l.Add(el)
            Next
            Return l
        End Function
        ''' <summary>
        ''' The first argument is used as the namespace prefix. The new element belongs to the
        ''' document but stays outside the tree until appendchild is called.
        ''' </summary>
        Public Function createelement(suffix As String, elementname As String, url As String) As XMLElement
            Dim element = Documento.CreateElement(suffix, elementname, url)
            Dim xmlel As New XMLElement
            xmlel.elemento = element
            Return xmlel
        End Function
        Public Function createelement(elementname As String) As XMLElement
            Dim element = Documento.CreateElement(elementname)
            Dim xmlel As New XMLElement
            xmlel.elemento = element
            Return xmlel
        End Function
        Public Sub save(filename As String)
            Documento.Save(filename)
        End Sub
    End Class
    ''' <summary>
    ''' Holds a live XmlAttribute; setvalue converts its argument to a string through VB's implicit
    ''' conversion, so a Lua number 2 is stored as "2".
    ''' </summary>
    <MoonSharp.Interpreter.MoonSharpUserData()> Friend Class XMLAttribute
        Public attributo As System.Xml.XmlAttribute = Nothing
        Public Sub setvalue(value As Object)
            attributo.Value = value
        End Sub
        Public Function getvalue() As Object
            Return attributo.Value
        End Function
    End Class
    ''' <summary>
    ''' Holds a live XmlElement. setvalue assigns InnerText, which replaces every child node,
    ''' including child elements, with a single text node.
    ''' </summary>
    <MoonSharp.Interpreter.MoonSharpUserData()> Friend Class XMLElement
        Public elemento As System.Xml.XmlElement = Nothing
        Public Sub setvalue(value As Object)
            elemento.InnerText = value
        End Sub
        Public Function getvalue() As Object
            Return elemento.InnerText
        End Function
        Public Function getattributes() As List(Of XMLAttribute)
            Dim l As New List(Of XMLAttribute)
            For Each att As System.Xml.XmlAttribute In elemento.Attributes
                Dim a As New XMLAttribute
                a.attributo = att
                l.Add(a)
            Next
            Return l
        End Function
        ''' <summary>
        ''' XmlAttributeCollection.Append replaces an existing attribute of the same name, so
        ''' calling it twice with that name leaves only the last attribute.
        ''' </summary>
        Public Sub appendattribute(attribute As XMLAttribute)
            elemento.Attributes.Append((attribute.attributo))
        End Sub
        ''' <summary>
        ''' If the attribute is not on this element, Remove changes nothing and no error is raised.
        ''' </summary>
        Public Sub removeattribute(attribute As XMLAttribute)
            elemento.Attributes.Remove(attribute.attributo)
        End Sub
        Public Sub appendchild(element As XMLElement)
            elemento.AppendChild(element.elemento)
        End Sub
        ''' <summary>
        ''' Unlike XMLDocument's version, this searches the descendants of this element, so the same
        ''' name can give different results depending on where the search starts.
        ''' </summary>
        Public Function getelementbyname(elementname As String) As XMLElement
            Dim lista As XmlNodeList = elemento.GetElementsByTagName(elementname)
            For Each nodo As System.Xml.XmlElement In lista
                Dim el As New XMLElement
                el.elemento = nodo
                Return el
            Next
            Return Nothing
        End Function
        Public Function getelementsbyname(elementname As String) As List(Of XMLElement)
            Dim lista As XmlNodeList = elemento.GetElementsByTagName(elementname)
            Dim l As New List(Of XMLElement)
            For Each nodo As System.Xml.XmlElement In lista
                Dim el As New XMLElement
                el.elemento = nodo
                l.Add(el)
            Next
            Return l
        End Function
    End Class
    ''' <summary>
    ''' Script view of Errore; both properties read and write it directly, so every Errorn instance
    ''' sees and changes the same code and message.
    ''' </summary>
    <MoonSharp.Interpreter.MoonSharpUserData()> Friend Class Errorn
        Public Property errorcode() As String
            Get
                Return Errore.CodiceErrore
            End Get
            Set(ByVal value As String)
                Errore.CodiceErrore = value
            End Set
        End Property
        Public Property errormessage() As String
            Get
                Return Errore.MessaggioErrore
            End Get
            Set(ByVal value As String)
                Errore.MessaggioErrore = value
                ' A non-empty message is also appended, surrounded by line breaks, to
                ' LUA.GestoreOutput.Testo when that control exists; an empty string only
                ' overwrites the stored message.
                If Not IsNothing(LUA.GestoreOutput.Testo) And value <> "" Then
                    LUA.GestoreOutput.Testo.Text = LUA.GestoreOutput.Testo.Text & vbNewLine & value & vbNewLine
                End If

            End Set
        End Property
    End Class
    <MoonSharp.Interpreter.MoonSharpUserData()> Partial Friend Class Notification
        ''' <summary>
        ''' The record being built. The constructor gives it a placeholder title and description,
        ''' the current time for its three dates, the earliest Date for DataFinoA, and type Avviso.
        ''' </summary>
        Public Notifica As New CDati.CNotifica
        ''' <summary>
        ''' The id and keys are kept outside Parametri so that actionemail can put them back after
        ''' it empties the parameters.
        ''' </summary>
        Private IdTemplate As Integer = 0
        Private ChiaviTemplate As New Newtonsoft.Json.Linq.JObject
        Public Sub New()
            Notifica.Titolo = "New notification"
            Notifica.Descrizione = "Description"
            Notifica.Data = Now
            Notifica.DataNotifica = Notifica.Data
            Notifica.DataPromemoria = Notifica.Data
            Notifica.DataFinoA = New Date(1, 1, 1)
            Notifica.Tipo = CDati.CNotifica.TipiNotifica.Avviso
        End Sub
        ''' <summary>
        ''' Stores the id and either updates or adds the IDTEMP entry; TryGetValue with a Nothing
        ''' target is used only to test whether the key exists.
        ''' </summary>
        Public Sub idtemplatemail(value As Integer)
            IdTemplate = value
            If Notifica.Parametri.TryGetValue("IDTEMP", Nothing) = True Then
                Notifica.Parametri("IDTEMP") = IdTemplate
            Else
                Notifica.Parametri.Add("IDTEMP", IdTemplate)
            End If
        End Sub
        ''' <summary>
        ''' Starts a new empty JObject rather than clearing the old one, so VALTEMP now points at
        ''' the new object and the previous one is left as it was.
        ''' </summary>
        Public Sub clearvaluetemplatemail()
            ChiaviTemplate = New Newtonsoft.Json.Linq.JObject
            If Notifica.Parametri.TryGetValue("VALTEMP", Nothing) = True Then
                Notifica.Parametri("VALTEMP") = ChiaviTemplate
            Else
                Notifica.Parametri.Add("VALTEMP", ChiaviTemplate)
            End If
        End Sub
        ''' <summary>
        ''' After the key is written, the same ChiaviTemplate object is stored again under VALTEMP,
        ''' so the parameter holds every key added since the last clear.
        ''' </summary>
        Public Sub addvaluetemplatemail(key As String, value As Object)
            ' Values are converted: numeric values are stored as Double, so "12" becomes
            ' 12.0, and anything else is stored as text. An existing key is overwritten with the
            ' converted value.
            If ChiaviTemplate.TryGetValue(key, Nothing) = True Then
                If IsNumeric(value) Then
                    ChiaviTemplate(key) = CDbl(value)
                Else
                    ChiaviTemplate(key) = CStr(value)
                End If
            Else
                If IsNumeric(value) Then
                    ChiaviTemplate.Add(key, CDbl(value))
                Else
                    ChiaviTemplate.Add(key, CStr(value))
                End If
            End If
            If Notifica.Parametri.TryGetValue("VALTEMP", Nothing) = True Then
                Notifica.Parametri("VALTEMP") = ChiaviTemplate
            Else
                Notifica.Parametri.Add("VALTEMP", ChiaviTemplate)
            End If
        End Sub
        ''' <summary>
        ''' Switches to Mail and rebuilds Parametri from scratch: RemoveAll empties it, then MAIL,
        ''' IDTEMP and VALTEMP are added from the stored id and keys. Later calls to idtemplatemail
        ''' or addvaluetemplatemail still update these entries in place.
        ''' </summary>
        Public Sub actionemail(email As String)
            Notifica.Tipo = CDati.CNotifica.TipiNotifica.Mail
            Notifica.Parametri.RemoveAll()
            Notifica.Parametri.Add("MAIL", email)
            Notifica.Parametri.Add("IDTEMP", IdTemplate)
            Notifica.Parametri.Add("VALTEMP", ChiaviTemplate)
        End Sub
        ''' <summary>
        ''' Switches back to Avviso and removes every parameter, including MAIL, IDTEMP and VALTEMP.
        ''' IdTemplate and ChiaviTemplate keep their values, so a later actionemail restores them.
        ''' </summary>
        Public Sub actionallert()
            Notifica.Tipo = CDati.CNotifica.TipiNotifica.Avviso
            Notifica.Parametri.RemoveAll()
        End Sub
    End Class

End Class
