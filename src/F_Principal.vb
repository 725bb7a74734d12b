' A Windows form that updates an Access database to a newer structure and supplies helpers for new
' codes and Spanish IBANs. The update button reads the database path from the first line of the
' INI file named in a text box, opens one shared OLE DB connection, runs two version UPDATE
' statements and closes the connection. Progress and errors build up in one log string that is
' shown in a status box. Nou_Codi uses the shared connection, so ObrirAcc must run before it and
' TancarAcc after it.
Imports System.IO
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Drawing.Printing.PrintController

Public Class F_Principal
    Inherits System.Windows.Forms.Form

#Region "declaració de variables"
    ''' <summary>
    ''' Connection string prefix; RutaACC supplies the file path appended after Data Source.
    ''' </summary>
    Private Const String_ACC As String = "Provider=Microsoft.ACE.OLEDB.12.0;Jet OLEDB:Database Password=YOUR_DB_PASSWORD;Persist Security Info=False;Data Source="
    Dim RutaINI As String
    ''' <summary>
    ''' Shared connection opened by ObrirAcc and closed by TancarAcc; TancarAcc does not set it back
    ''' to Nothing.
    ''' </summary>
    Dim SG As OleDbConnection
    Dim Paths() As String
    ''' <summary>
    ''' Log is never cleared, so each run appends to the text from earlier runs.
    ''' </summary>
    Dim Arxiu, Log As String
    Dim Resposta As Long
    Dim Nivell As Integer
#End Region
    Protected Friend Sub ObrirAcc()
        ' RutaINI must be set before this call, because RutaACC opens that file.
        Dim Connexio As String = String_ACC & RutaACC(RutaINI)
        SG = New OleDbConnection
        SG.ConnectionString = Connexio
        SG.Open()
    End Sub

    Protected Friend Sub TancarAcc()
        If SG IsNot Nothing Then
            SG.Close()
            SG.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Only the first line is kept. Reading stops at the first empty line or at end of file, and an
    ''' empty first line gives an empty path.
    ''' </summary>
    Protected Friend Function RutaACC(ByVal INI_Ruta As String) As String
        Dim NL As Integer
        Dim StreamLectura As New StreamReader(INI_Ruta)
        Dim ItemLlegit As String
        RutaACC = ""
        Do
            ItemLlegit = StreamLectura.ReadLine()
            NL += 1
            Select Case NL
                Case 1
                    RutaACC = ItemLlegit
            End Select
        Loop While ItemLlegit <> ""
        StreamLectura.Close()
    End Function

    ''' <summary>
    ''' The button is disabled during the run and enabled again in Finally, so it cannot start twice
    ''' at once.
    ''' </summary>
    Private Sub B_ESTRUCTURA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_ESTRUCTURA.Click
        Dim Comanda_SQL As OleDbCommand = New OleDbCommand

        Try
            B_ESTRUCTURA.Enabled = False
            RutaINI = TXT_INI.Text
            Log &= "Actualitzant estructura..." & vbCrLf
            TXT_STATUS.Text = Log
            ' Refresh repaints the status box now, because the click handler blocks the message
            ' loop until it returns.
            TXT_STATUS.Refresh()
            ObrirAcc()
            ' Each UPDATE has its own Try, so a failure in the first still lets the second run. If
            ' ObrirAcc fails, the outer Catch logs the error and both are skipped.
            Try
                Comanda_SQL = SG.CreateCommand
                Comanda_SQL.CommandText = "UPDATE PIJKW_VERSIO SET VERSIO = 1.02"
                Comanda_SQL.ExecuteNonQuery()
            Catch ex As Exception
                Log &= "Error: " & vbCrLf
                Log &= ex.Message & vbCrLf
                TXT_STATUS.Text = Log
                TXT_STATUS.Refresh()
            End Try

            Try
                Comanda_SQL = SG.CreateCommand
                Comanda_SQL.CommandText = "UPDATE PIJKW_USERS SET VERSIO = 1.01 WHERE VERSIO > 1.01"
                Comanda_SQL.ExecuteNonQuery()
            Catch ex As Exception
                Log &= "Error: " & vbCrLf
                Log &= ex.Message & vbCrLf
                TXT_STATUS.Text = Log
                TXT_STATUS.Refresh()
            End Try

            TancarAcc()
            Log &= "Estructura actualitzada..." & vbCrLf
            TXT_STATUS.Text = Log
            TXT_STATUS.Refresh()
        Catch ex As Exception
            Log &= "Error: " & vbCrLf
            Log &= ex.Message & vbCrLf
            TXT_STATUS.Text = Log
            TXT_STATUS.Refresh()
        Finally
            Resposta = MsgBox("Prem una tecla per continuar", MsgBoxStyle.Information, "WelnoriaGest Updater")
            B_ESTRUCTURA.Enabled = True
        End Try
    End Sub

    Private Sub B_SORTIR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_SORTIR.Click
        End
    End Sub

    ''' <summary>
    ''' Returns the fallback OBJNN when the database value is DBNull, and OBJ otherwise.
    ''' </summary>
    Private Function NN(ByVal OBJ, ByVal OBJNN)
        If IsDBNull(OBJ) Then
            NN = OBJNN
        Else
            NN = OBJ
        End If
    End Function

    ''' <summary>
    ''' Finds the lowest unused number by walking the existing codes in ascending order. For
    ''' example, codes 0000000001, 0000000002 and 0000000004 give "0000000003". An empty table gives
    ''' "0000000001", and any error gives -1.
    ''' </summary>
    Public Function Nou_Codi(ByVal TAULA As String)
        Dim Autoincrement As Boolean = True
        Dim Correlatiu As Boolean = False
        Dim Codi_Camp As String = ""
        Dim Comanda_SQL As OleDbCommand
        Dim Dr_SQL As OleDbDataReader = Nothing
        Dim nCorrelatiu As Long, nLong As Short, SQL As String, Codi_Str As String
        Correlatiu = False
        nLong = 0
        SQL = ""
        nCorrelatiu = 1

        Try
            ' Only COMPTES_BANC has a field and length set, using 10-digit zero-padded text codes.
            Select Case TAULA.ToUpper
                Case Is = "COMPTES_BANC"
                    Codi_Camp = "CODI_CB"
                    Correlatiu = False
                    nLong = 10
            End Select
            If Not Correlatiu Then
                Codi_Str = ""
                SQL = "SELECT " & Codi_Camp & " AS CODI FROM " & TAULA & _
                    " WHERE " & Codi_Camp & " > '" & Codi_Str.PadLeft(nLong, "0") & "'" & _
                    " ORDER BY " & Codi_Camp
            ElseIf Correlatiu = Autoincrement Then
                SQL = "SELECT " & Codi_Camp & " AS CODI FROM " & TAULA & _
                    " WHERE " & Codi_Camp & " > 0" & _
                    " ORDER BY " & Codi_Camp
            End If
            Comanda_SQL = SG.CreateCommand
            Comanda_SQL.CommandText = SQL
            Dr_SQL = Comanda_SQL.ExecuteReader()
            Do While Dr_SQL.Read
                If Correlatiu Then
                    If Val(Dr_SQL.Item("CODI")) = nCorrelatiu Then
                        nCorrelatiu += 1
                    Else
                        ' Returns from inside the Try, so the Finally still closes the reader.
                        Nou_Codi = nCorrelatiu
                        Exit Function
                    End If
                Else
                    If Val(Dr_SQL.Item("CODI")) = nCorrelatiu Then
                        nCorrelatiu += 1
                    Else
                        Nou_Codi = CStr(nCorrelatiu).PadLeft(nLong, "0")
                        Exit Function
                    End If
                End If
            Loop
            Dr_SQL.Close()
            Dr_SQL = Nothing
            If Correlatiu Then
                Nou_Codi = nCorrelatiu
            Else
                Nou_Codi = CStr(nCorrelatiu).PadLeft(nLong, "0")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Nou Codi", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Nou_Codi = -1
        Finally
            If Dr_SQL IsNot Nothing Then Dr_SQL.Close()
        End Try
    End Function

    Public Function IBAN_ES(ByVal CCC As String) As String
        Dim DC As String
        ' Builds the ISO 13616 check digits by appending E=14, S=28 and "00" to the account, then
        ' taking 98 minus the remainder mod 97. A remainder of 95 gives "03".
        DC = Format(98 - CalcularModulo(CCC & "142800", 97), "00")
        IBAN_ES = "ES" & DC & CCC
    End Function

    ''' <summary>
    ''' Computes the remainder one digit at a time, so values of any length fit in a Long. For
    ''' "1234" mod 97, the remainders are 1, 12, 26 and then 70.
    ''' </summary>
    Public Function CalcularModulo(ByVal Numero As String, ByVal Modulo As Integer) As String
        Dim Resultat As Long
        Dim Residu As Long
        Dim Digit As Integer
        For Digit = 1 To Len(Numero)
            Resultat = CStr(Residu) & Mid(Numero, Digit, 1)
            Residu = Resultat Mod Modulo
        Next Digit
        CalcularModulo = Residu
    End Function

    Private Sub B_Update_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_Update.Click
        Exit Sub
    End Sub

End Class
