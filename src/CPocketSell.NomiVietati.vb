' Validates candidate table and field names, splits file paths into their parts, empties the
' temporary folders and encrypts or decrypts strings with TripleDES. SmontaPercorso is the
' splitter that the package routines use to index extracted files by name, and SvuotaTEMP clears
' the folder those files are extracted into. CRIPTA and DECRIPTA share the class key as their
' default, so text encrypted with a custom Chiave decrypts only when the same Chiave is passed
' back.
Imports System.IO
Imports System
Imports System.Net.Mail
Imports System.Text
Imports DevExpress.XtraEditors
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports System.Math


Imports Microsoft.VisualBasic.FileIO
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Controls
Imports System.Media
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Security

Partial Friend Class CPocketSell

    ''' <summary>
    ''' Used by CRIPTA and DECRIPTA when no Chiave is given; its UTF-8 bytes become the TripleDES
    ''' key, so changing it makes text encrypted under the old value decrypt to an empty or wrong
    ''' string.
    ''' </summary>
    Private Const SKEY As String = "YOUR-24-CHAR-SECRET-KEY!"

    ''' <summary>
    ''' Returns True when a name contains forbidden characters, starts with a digit after trimming,
    ''' carries a reserved prefix or equals a reserved word, all compared case-insensitively. For
    ''' example, "2foto" and "ID" are always rejected, and "thumb_foto" is rejected unless
    ''' SuperUtente is True.
    ''' </summary>
    Public Function IsNomeVietato(Stringa As String, Optional SuperUtente As Boolean = False) As Boolean

        ' Forbidden characters are checked on the untrimmed string, before surrounding whitespace
        ' is removed.
        If IsCaratteriVietati(Stringa) Then Return True

        Stringa = Trim(Stringa)

        If IsNumeric(Mid(Stringa, 1, 1)) Then Return True
        If LCase(Stringa) = "uta" Then Return True

        ' Prefix checks apply only when SuperUtente is False; for so_ and lo_, NT.SuperU must also
        ' be False to reject, so a global super user can still use a name like so_orders.
        If Not SuperUtente Then
            If Mid(LCase(Stringa), 1, 6) = "gguid_" Then Return True
            If Mid(LCase(Stringa), 1, 4) = "acc_" Then Return True
            If Mid(LCase(Stringa), 1, 3) = "so_" And Not NT.SuperU Then Return True
            If Mid(LCase(Stringa), 1, 3) = "lo_" And Not NT.SuperU Then Return True
            If Mid(LCase(Stringa), 1, 4) = "dat_" Then Return True
            If Mid(LCase(Stringa), 1, 4) = "lat_" Then Return True
            If Mid(LCase(Stringa), 1, 4) = "lng_" Then Return True
            If Mid(LCase(Stringa), 1, 6) = "thumb_" Then Return True
            If Mid(LCase(Stringa), 1, 5) = "file_" Then Return True
            If Mid(LCase(Stringa), 1, 2) = "xx" Then Return True

        End If

        ' These exact names are rejected for every caller, super user or not.
        If LCase(Stringa) = "ida" Then Return True
        If LCase(Stringa) = "id" Then Return True
        If LCase(Stringa) = "webid" Then Return True
        If LCase(Stringa) = "global" Then Return True
        If LCase(Stringa) = "nn" Then Return True
        If LCase(Stringa) = "cc" Then Return True
        If LCase(Stringa) = "dd" Then Return True
        If LCase(Stringa) = "qq" Then Return True
        If LCase(Stringa) = "dsc" Then Return True
        If LCase(Stringa) = "dsp" Then Return True
        If LCase(Stringa) = "dsq1" Then Return True
        If LCase(Stringa) = "dsq2" Then Return True
        If LCase(Stringa) = "ind" Then Return True
        If LCase(Stringa) = "indcolonna" Then Return True
        If LCase(Stringa) = "arc" Then Return True
        If LCase(Stringa) = "eli" Then Return True

        If LCase(Stringa) = "gguid" Then Return True

        If LCase(Stringa) = "tid" Then Return True

        If LCase(Stringa) = "gguidp" Then Return True
        If LCase(Stringa) = "ut" Then Return True

        If LCase(Stringa) = "select" Then Return True
        If LCase(Stringa) = "note" Then Return True
        If LCase(Stringa) = "gguid" Then Return True
        If LCase(Stringa) = "gguidp" Then Return True
        If LCase(Stringa) = "tid" Then Return True
        If LCase(Stringa) = "arc" Then Return True
        If LCase(Stringa) = "ind" Then Return True
        If LCase(Stringa) = "memo" Then Return True
        If LCase(Stringa) = "password" Then Return True
        If LCase(Stringa) = "from" Then Return True
        If LCase(Stringa) = "where" Then Return True
        If LCase(Stringa) = "join" Then Return True
        If LCase(Stringa) = "insert" Then Return True
        If LCase(Stringa) = "create" Then Return True
        If LCase(Stringa) = "table" Then Return True
        If LCase(Stringa) = "field" Then Return True
        If LCase(Stringa) = "desc" Then Return True
        If LCase(Stringa) = "order" Then Return True
        If LCase(Stringa) = "by" Then Return True
        If LCase(Stringa) = "descent" Then Return True

        If LCase(Stringa) = "right" Then Return True
        If LCase(Stringa) = "left" Then Return True
        If LCase(Stringa) = "key" Then Return True
        If LCase(Stringa) = "update" Then Return True
        If LCase(Stringa) = "unique" Then Return True
        If LCase(Stringa) = "fulltext" Then Return True
        If LCase(Stringa) = "index" Then Return True

        If LCase(Stringa) = "float" Then Return True
        If LCase(Stringa) = "double" Then Return True
        If LCase(Stringa) = "single" Then Return True
        If LCase(Stringa) = "memo" Then Return True
        If LCase(Stringa) = "text" Then Return True
        If LCase(Stringa) = "database" Then Return True
        If LCase(Stringa) = "right" Then Return True
        If LCase(Stringa) = "left" Then Return True

        If LCase(Stringa) = "trigger" Then Return True
        If LCase(Stringa) = "group" Then Return True
        If LCase(Stringa) = "parameters" Then Return True
        If LCase(Stringa) = "icon" Then Return True
        If LCase(Stringa) = "panel" Then Return True
        If LCase(Stringa) = "procedure" Then Return True
        If LCase(Stringa) = "file" Then Return True

        Return False

    End Function
    ''' <summary>
    ''' Splits at the last backslash or platform separator, then splits the file part at its last
    ''' dot. For example, C:\tmp\foto.tar.jpg gives PercorsoFile C:\tmp\, NomeFileCompleto
    ''' foto.tar.jpg, NomeFile foto.tar and EstensioneFile jpg.
    ''' </summary>
    Public Function SmontaPercorso(NomeFile As String) As DatPercorsoFile
        Dim Pos As Integer
        Dim Temp(4) As String

        Dim Est As String


        For Pos = Len(NomeFile) To 1 Step -1
            If Mid(NomeFile, Pos, 1) = "\" Or Mid(NomeFile, Pos, 1) = IO.Path.DirectorySeparatorChar Then
                Exit For
            End If
        Next
        ' With no separator the loop leaves Pos at 0, so the whole string becomes the file name
        ' and the folder part is empty.
        Temp(1) = Mid(NomeFile, Pos + 1)
        Temp(2) = Left(NomeFile, Pos)


        For Pos = Len(Temp(1)) To 1 Step -1
            If Mid(Temp(1), Pos, 1) = "." Then
                Exit For
            End If
        Next

        ' With no dot the extension is empty and NomeFile is the whole file name; a name like .txt
        ' gives extension txt and an empty NomeFile.
        Est = If(Pos > 0, Mid(Temp(1), Pos + 1), "")

        Temp(3) = Est


        If Pos > 0 Then
            Temp(4) = Left(Temp(1), Pos - 1)
        Else
            Temp(4) = Temp(1)
        End If
        Dim r As New DatPercorsoFile
        r.PercorsoCompleto = NomeFile
        r.EstensioneFile = Temp(3)
        r.NomeFile = Temp(4)
        r.PercorsoFile = Temp(2)
        r.NomeFileCompleto = Temp(1)
        Return r

    End Function
    ''' <summary>
    ''' Deletes only the files directly inside PercorsoTemp, not subfolders. PercorsoTemp is
    ''' expected to end with a separator, which is cut off before listing. The first failed delete
    ''' ends the loop silently, leaving the remaining files in place.
    ''' </summary>
    Public Sub SvuotaTEMP()
        Try
            Dim files() As String
            files = Directory.GetFiles(Mid(PercorsoTemp, 1, Len(PercorsoTemp) - 1))
            For fc As Integer = 0 To UBound(files)


                File.Delete(files(fc))
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Works like SvuotaTEMP, but on PercorsoTempUpdate.
    ''' </summary>
    Public Sub SvuotaTEMPUPDATE()
        Try
            Dim files() As String
            files = Directory.GetFiles(Mid(Me.PercorsoTempUpdate, 1, Len(Me.PercorsoTempUpdate) - 1))
            For fc As Integer = 0 To UBound(files)


                File.Delete(files(fc))
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Encrypts in ECB mode with the default PKCS7 padding and returns Base64. The ciphertext is
    ''' the UTF-8 length rounded up to a multiple of 8, plus a full block when already a multiple: 5
    ''' bytes give 8 bytes (12 Base64 characters), and 8 bytes give 16 (24 characters).
    ''' </summary>
    Public Function CRIPTA(sIn As String, Optional Chiave As String = "") As String
        If IsNothing(sIn) Then Return ""
        If sIn = "" Then Return ""

        Dim sOut As String

        Dim des As New TripleDESCryptoServiceProvider()

        Dim sKeyT = ""
        If Not Chiave = "" Then
            sKeyT = Chiave

        Else
            sKeyT = SKEY

        End If
        ' The key's UTF-8 form must be 16 or 24 bytes; any other length throws here, and with no
        ' handler the exception reaches the caller.
        des.Key = System.Text.Encoding.UTF8.GetBytes(sKeyT)
        des.Mode = CipherMode.ECB

        Dim ct As ICryptoTransform = des.CreateEncryptor()
        Dim input() As Byte = Encoding.UTF8.GetBytes(sIn)
        sOut = Convert.ToBase64String(ct.TransformFinalBlock(input, 0, input.Length))

        Return sOut
    End Function
    Public Function DECRIPTA(sOut As String, Optional Chiave As String = "") As String

        If IsNothing(sOut) Then Return ""
        If sOut = "" Then Return ""

        Dim des As New TripleDESCryptoServiceProvider()

        Dim sKeyT = ""
        If Not Chiave = "" Then
            sKeyT = Chiave

        Else
            sKeyT = SKEY

        End If
        des.Key = System.Text.Encoding.UTF8.GetBytes(sKeyT)
        des.Mode = CipherMode.ECB

        Dim sIn As String

        sIn = ""
        ' Key errors still throw above, but malformed Base64 or a padding failure here returns an
        ' empty string, the same result as empty input.
        Try


            Dim ct As ICryptoTransform = des.CreateDecryptor()
            Dim input() As Byte = Convert.FromBase64String(sOut)
            sIn = Encoding.UTF8.GetString(ct.TransformFinalBlock(input, 0, input.Length))
        Catch ex As Exception
            Return ""
        End Try


        Return sIn
    End Function

End Class
