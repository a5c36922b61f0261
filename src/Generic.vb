''' <summary>
''' Defines five script classes, each inheriting CScriptBase and implementing IScript, that store
''' TableName, FM, NT and DB in private backing fields exposed through plain properties. Each
''' class's Execute takes a different parameter set, resets the passed-in error object first, and
''' returns True on success. The Execute parameters named FM, NT and DB shadow the properties, so
''' the stored fields are never read by these methods. Only CScript_Row does work: it rewrites the
''' "descrizione" column of every row of the table it receives, bracketed by start and end update
''' calls, and reports failure through GERROR with a False result.
''' </summary>
Class CScript_card : Inherits CScriptBase : Implements IScript
    ''' <summary>
    ''' Starts as an empty string, so reading TableName before it is set yields "" rather than
    ''' Nothing.
    ''' </summary>
    Private _TableName As String = ""
    Private _FM As FMain
    Private _NT As CPocketSell
    Private _DB As CDati

    Public Property TableName() As String Implements IScript.TableName
        Get
            Return _TableName
        End Get
        Set(ByVal value As String)
            _TableName = value
        End Set
    End Property
    Public Property FM() As FMain Implements IScript.FM
        Get
            Return _FM
        End Get
        Set(ByVal value As FMain)
            _FM = value
        End Set
    End Property
    Public Property NT() As CPocketSell Implements IScript.NT
        Get
            Return _NT
        End Get
        Set(ByVal value As CPocketSell)
            _NT = value
        End Set
    End Property
    Public Property DB() As CDati Implements IScript.DB
        Get
            Return _DB
        End Get
        Set(ByVal value As CDati)
            _DB = value
        End Set
    End Property
    ''' <summary>
    ''' Receives the detail object in addition to the shared context, but only clears GERROR so the
    ''' caller never sees an error left from an earlier call, then reports success.
    ''' </summary>
    Public Function Execute(ByVal FM As FMain, ByVal NT As CPocketSell, ByVal DB As CDati, ByVal Dettaglio As IDettaglio, ByRef GERROR As CPocketSell.CErrore) As Boolean Implements IScript.Execute
        GERROR.Reset()


        Return True
    End Function
End Class

Class CScript_FieldCard : Inherits CScriptBase : Implements IScript
    Private _TableName As String = ""
    Private _FM As FMain
    Private _NT As CPocketSell
    Private _DB As CDati

    Public Property TableName() As String Implements IScript.TableName
        Get
            Return _TableName
        End Get
        Set(ByVal value As String)
            _TableName = value
        End Set
    End Property
    Public Property FM() As FMain Implements IScript.FM
        Get
            Return _FM
        End Get
        Set(ByVal value As FMain)
            _FM = value
        End Set
    End Property
    Public Property NT() As CPocketSell Implements IScript.NT
        Get
            Return _NT
        End Get
        Set(ByVal value As CPocketSell)
            _NT = value
        End Set
    End Property
    Public Property DB() As CDati Implements IScript.DB
        Get
            Return _DB
        End Get
        Set(ByVal value As CDati)
            _DB = value
        End Set
    End Property
    ''' <summary>
    ''' Same reset-and-succeed behaviour as the card script; the extra Campo argument carries the
    ''' control field and is not consulted.
    ''' </summary>
    Public Function Execute(ByVal FM As FMain, ByVal NT As CPocketSell, ByVal DB As CDati, ByVal Dettaglio As IDettaglio, ByVal Campo As CDati.CCampoControllo, ByRef GERROR As CPocketSell.CErrore) As Boolean Implements IScript.Execute
        GERROR.Reset()

        Return True
    End Function
End Class

Class CScript_FieldRow : Inherits CScriptBase : Implements IScript
    Private _TableName As String = ""
    Private _FM As FMain
    Private _NT As CPocketSell
    Private _DB As CDati

    Public Property TableName() As String Implements IScript.TableName
        Get
            Return _TableName
        End Get
        Set(ByVal value As String)
            _TableName = value
        End Set
    End Property
    Public Property FM() As FMain Implements IScript.FM
        Get
            Return _FM
        End Get
        Set(ByVal value As FMain)
            _FM = value
        End Set
    End Property
    Public Property NT() As CPocketSell Implements IScript.NT
        Get
            Return _NT
        End Get
        Set(ByVal value As CPocketSell)
            _NT = value
        End Set
    End Property
    Public Property DB() As CDati Implements IScript.DB
        Get
            Return _DB
        End Get
        Set(ByVal value As CDati)
            _DB = value
        End Set
    End Property
    ''' <summary>
    ''' Receives a table and one of its rows; GERROR is cleared and True returned without touching
    ''' either.
    ''' </summary>
    Public Function Execute(ByVal FM As FMain, ByVal NT As CPocketSell, ByVal DB As CDati, ByVal Tabella As CTabella, ByVal Riga As DataRow, ByRef GERROR As CPocketSell.CErrore) As Boolean Implements IScript.Execute
        GERROR.Reset()


        Return True
    End Function
End Class

Class CScript_Program : Inherits CScriptBase : Implements IScript
    Private _TableName As String = ""
    Private _FM As FMain
    Private _NT As CPocketSell
    Private _DB As CDati

    Public Property TableName() As String Implements IScript.TableName
        Get
            Return _TableName
        End Get
        Set(ByVal value As String)
            _TableName = value
        End Set
    End Property
    Public Property FM() As FMain Implements IScript.FM
        Get
            Return _FM
        End Get
        Set(ByVal value As FMain)
            _FM = value
        End Set
    End Property
    Public Property NT() As CPocketSell Implements IScript.NT
        Get
            Return _NT
        End Get
        Set(ByVal value As CPocketSell)
            _NT = value
        End Set
    End Property
    Public Property DB() As CDati Implements IScript.DB
        Get
            Return _DB
        End Get
        Set(ByVal value As CDati)
            _DB = value
        End Set
    End Property

    ''' <summary>
    ''' Program-level variant with no table, row or detail argument; it only clears GERROR and
    ''' succeeds.
    ''' </summary>
    Public Function Execute(ByVal FM As FMain, ByVal NT As CPocketSell, ByVal DB As CDati, ByRef GERROR As CPocketSell.CErrore) As Boolean Implements IScript.Execute
        GERROR.Reset()

        Return True
    End Function
End Class

Class CScript_Row : Inherits CScriptBase : Implements IScript
    Private _TableName As String = ""
    Private _FM As FMain
    Private _NT As CPocketSell
    Private _DB As CDati

    Public Property TableName() As String Implements IScript.TableName
        Get
            Return _TableName
        End Get
        Set(ByVal value As String)
            _TableName = value
        End Set
    End Property
    Public Property FM() As FMain Implements IScript.FM


        Get
            Return _FM
        End Get
        Set(ByVal value As FMain)
            _FM = value
        End Set
    End Property
    Public Property NT() As CPocketSell Implements IScript.NT
        Get
            Return _NT
        End Get
        Set(ByVal value As CPocketSell)
            _NT = value
        End Set
    End Property
    Public Property DB() As CDati Implements IScript.DB
        Get
            Return _DB
        End Get
        Set(ByVal value As CDati)
            _DB = value
        End Set
    End Property
    ''' <summary>
    ''' Returns True after every row has been rewritten, or False with GERROR filled if any step
    ''' throws; rows already changed before the failure are not restored here.
    ''' </summary>
    Public Function Execute(ByVal FM As FMain, ByVal NT As CPocketSell, ByVal DB As CDati, ByVal Tabella As CTabella, ByVal Riga As DataRow, ByRef GERROR As CPocketSell.CErrore) As Boolean Implements IScript.Execute
        GERROR.Reset()

        ' Tracks whether an update has been opened and not yet closed, so the handler closes only
        ' an update this method started; if InizioAggiornamentoTabella itself throws, the flag is
        ' still False and FineAggiornamentoTabella is skipped.
        Dim Aggiornamento As Boolean = False
        Try
            Tabella.InizioAggiornamentoTabella()
            Aggiornamento = True
            ' Each row gets the new value written first and then CambioValoriRiga is called with
            ' the "descrizione" field descriptor and True; with three rows that means three writes
            ' and three notifications, in row order.
            For Each R As DataRow In Tabella.TabellaDati.Rows
                R.Item("descrizione") = "ciao ciao"
                Tabella.CambioValoriRiga(Tabella.ElencoCampi("descrizione"), R, True)
            Next R
            ' Cleared before FineAggiornamentoTabella so that if closing the update throws, the
            ' handler does not call it a second time.
            Aggiornamento = False
            Tabella.FineAggiornamentoTabella()
        Catch ex As Exception
            ' Failure is reported through the ByRef error object with a fixed code and the
            ' exception text, leaving the caller to decide how to surface it.
            GERROR.CodiceErrore = "E363"
            GERROR.MessaggioErrore = ex.Message()
            If Aggiornamento Then Tabella.FineAggiornamentoTabella()
            Return False
        End Try

        Return True
    End Function
End Class
