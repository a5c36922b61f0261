' Reads automatic counters from so_counters by gguid and renders their numeric value as text,
' optionally through a mask where a run of asterisks marks zero-padded digits.
' ValoreAttualeContatore gives the stored value, ValoreNuovoContatore the next one and can write
' it back. Both return the number through ValoreNumerico and the text as the result, and share
' FormattaMascheraContatore for masked output. A missing counter yields 0 and "0".
Imports System.Data.SqlClient

Partial Friend Class CDati
    '****************************************************************************************
    'Funzioni legate alla gestione dei contatori automatici
    '****************************************************************************************
    Public Function ValoreAttualeContatore(Sistema As CSistema, GGUIDContatore As String, ByRef ValoreNumerico As Single) As String
        Dim TmpTable As DataTable

        ' Apostrophes in the id are doubled so the value stays inside the SQL string literal.
        TmpTable = Sistema.Tabella("SELECT [countervalue],countermask FROM so_counters WHERE gguid='" & Replace(GGUIDContatore, "'", "''") & "'")

        If TmpTable.Rows.Count() = 0 Then
            ValoreNumerico = 0
            ValoreAttualeContatore = "0"
        Else
            ValoreNumerico = CSng(TmpTable.Rows(0).Item("countervalue"))
            ' In effect only an empty mask takes this branch, giving the bare Single text; any
            ' other mask, including a lone "*", goes to the formatter.
            If TmpTable.Rows(0).Item("countermask") = "" And TmpTable.Rows(0).Item("countermask") <> "*" Then
                ValoreAttualeContatore = ValoreNumerico.ToString
            Else
                ValoreAttualeContatore = FormattaMascheraContatore(ValoreNumerico, CStr(TmpTable.Rows(0).Item("countermask")))
            End If
        End If
    End Function

    Public Function FormattaMascheraContatore(ValoreContatore As Single, Maschera As String) As String
        Dim MaskNumber As String
        Dim MaskAsterisks As String
        Dim nI As Integer
        Dim AsterisksFinished As Boolean
        ' Without asterisks the mask is a suffix, so 42 with "/A" gives "42/A"; the "0" format
        ' rounds away decimals.
        If Maschera.Contains("*") = False Then
            FormattaMascheraContatore = Format(ValoreContatore, "0") & Maschera
        Else
            MaskNumber = ""
            MaskAsterisks = ""
            AsterisksFinished = False
            ' Only the first run of asterisks is measured, and each of its stars becomes a "0"
            ' placeholder, so its length sets the minimum digit count.
            For nI = 1 To Maschera.Length
                If Mid(Maschera, nI, 1) = "*" And Not AsterisksFinished Then
                    MaskNumber = MaskNumber & "0"
                    MaskAsterisks = MaskAsterisks & "*"
                Else
                    If MaskAsterisks <> "" And Not AsterisksFinished Then AsterisksFinished = True
                End If
            Next
            FormattaMascheraContatore = Replace(Maschera, MaskAsterisks, Format(ValoreContatore, MaskNumber))
        End If
    End Function

    Public Function ValoreNuovoContatore(Sistema As CSistema, GGUIDContatore As String, ByRef ValoreNumerico As Single, Optional SalvaValore As Boolean = False) As String
        Dim TmpTable As DataTable

        TmpTable = Sistema.Tabella("SELECT [countervalue],countermask FROM so_counters WHERE gguid='" & Replace(GGUIDContatore, "'", "''") & "'")

        If TmpTable.Rows.Count() = 0 Then
            ValoreNumerico = 0
            ValoreNuovoContatore = "0"
        Else
            ' The stored value plus one; without SalvaValore nothing is written, so repeated calls
            ' return the same number.
            ValoreNumerico = CSng(TmpTable.Rows(0).Item("countervalue") + 1)
            If SalvaValore Then
                ' The value is stored only while it is still the one read; a call that finds it
                ' changed by another user reads the counter again, so no number is issued twice.
                Using Comando As New OleDb.OleDbCommand("UPDATE so_counters SET countervalue=@v WHERE gguid=@g AND countervalue=@p", Sistema.CN)
                    Comando.Parameters.AddWithValue("@v", ValoreNumerico)
                    Comando.Parameters.AddWithValue("@g", GGUIDContatore)
                    Comando.Parameters.AddWithValue("@p", TmpTable.Rows(0).Item("countervalue"))
                    ' The retry fills ValoreNumerico itself, and its result, built from the
                    ' freshly read row, is returned unchanged.
                    If Comando.ExecuteNonQuery() = 0 Then Return ValoreNuovoContatore(Sistema, GGUIDContatore, ValoreNumerico, True)
                End Using
                ' Raised only after a successful write, never for a preview or a missing counter.
                DASINCRONIZZARE = True
            End If
            If TmpTable.Rows(0).Item("countermask") = "" And TmpTable.Rows(0).Item("countermask") <> "*" Then
                ValoreNuovoContatore = ValoreNumerico.ToString
            Else
                ValoreNuovoContatore = FormattaMascheraContatore(ValoreNumerico, CStr(TmpTable.Rows(0).Item("countermask")))
            End If
        End If
    End Function

End Class
