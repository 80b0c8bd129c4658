Option Strict Off
Option Explicit On
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.IO
Imports ZipForge
Imports System.Data
Imports System.Data.OleDb
Imports itextsharp.text
Imports itextsharp.text.pdf
Imports System.Drawing
Imports System.Drawing.Printing

Partial Public Class frmSvr_MenuPrincipal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Looks up the license row whose key is strClaveLicencia, an underscore and mLicPc, so
    ''' "ABC123" and "7" give "ABC123_7". It runs on cnnBDAut without opening it, so that connection
    ''' must already be open. It leaves its result in bolError and strSsFs.
    ''' </summary>
    Private Sub Leer_LicEnSvrSie()
        ' Callers test bolError. It is cleared only after a row has actually been read, so a
        ' missing key, a query error or a closed connection all leave it True.
        bolError = True
        strLicSiePc = strClaveLicencia & "_" & mLicPc

        strSsFs = ""

        Try
            strLic = "SELECT * FROM AutLic2 WHERE AutLic2_Cve = " & PreparaStr(strLicSiePc)

            cmdLic = New SqlClient.SqlCommand(strLic, cnnBDAut)
            dapLic.SelectCommand = New SqlClient.SqlCommand(strLic, cnnBDAut)
            darLic = cmdLic.ExecuteReader

            If darLic.HasRows Then
                If darLic.Read Then
                    Try
                        ' Column 1 of AutLic2 is read by position. GetString throws on a database
                        ' null, and that case is turned into an empty strSsFs without failing the
                        ' lookup.
                        strSsFs = darLic.GetString(1).Trim
                    Catch ex As Exception
                        strSsFs = ""
                    End Try

                    bolError = False
                End If
            End If
        Catch ex As Exception
            ' bolError is still True here, so the caller sees the failure as well as the log
            ' entry.
            strMsgLog = "ERROR 11 Leer_LicEnSvrSie - " & ex.Message.ToString
            Grabar_ErrLog()
        Finally
            cmdLic.Dispose()
            dapLic.Dispose()
            darLic.Dispose()
            darLic.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the AutSis row for modSistema on the already open cnnBDAut. It places column 2 in
    ''' strUltVer and column 3 in datUltVer, and sets bolError False only when a row was read.
    ''' </summary>
    Private Sub Leer_UltimaVersion()
        'Para saber si está autorizado, lectura de AutSis
        bolError = True
        strUltVer = ""
        ' With no matching row, datUltVer keeps today's date and strUltVer stays empty.
        datUltVer = Today

        Try
            strLic = "SELECT * FROM AutSis WHERE AutSis_Sis = " & PreparaStr(modSistema)

            cmdLic = New SqlClient.SqlCommand(strLic, cnnBDAut)
            dapLic.SelectCommand = New SqlClient.SqlCommand(strLic, cnnBDAut)
            darLic = cmdLic.ExecuteReader

            If darLic.HasRows Then
                If darLic.Read Then
                    Try
                        ' Columns are read by position, so the version text must stay third in
                        ' AutSis.
                        strUltVer = darLic.GetString(2).Trim
                    Catch ex As Exception
                        strUltVer = ""
                    End Try

                    Try
                        ' GetDateTime needs a real date column at position 3. A null there throws
                        ' and drops into the catch.
                        datUltVer = darLic.GetDateTime(3)
                    Catch ex As Exception
                        datUltVer = ""
                    End Try

                    bolError = False
                End If
            End If
        Catch ex As Exception
            strMsgLog = "ERROR 11b Leer_UltimaVersion - " & ex.Message.ToString
            Grabar_ErrLog()
        Finally
            cmdLic.Dispose()
            dapLic.Dispose()
            dapLic.Dispose()
            darLic.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Sets grdPos to a fixed, read-only-looking list: alternating WhiteSmoke rows, whole-row
    ''' selection, no row headers, single vertical cell borders, and no resizing or new-row line.
    ''' Failures are logged and leave the grid with whatever settings were already applied.
    ''' </summary>
    Private Sub Asignar_PrmGrdPos()
        Try
            Dim dtgStyle As New DataGridViewCellStyle
            dtgStyle.BackColor = Color.WhiteSmoke

            grdPos.AlternatingRowsDefaultCellStyle = dtgStyle
            grdPos.SelectionMode = DataGridViewSelectionMode.FullRowSelect

            grdPos.RowHeadersVisible = False
            grdPos.ColumnHeadersVisible = True

            grdPos.BorderStyle = BorderStyle.Fixed3D
            grdPos.AdvancedCellBorderStyle.Left = DataGridViewAdvancedCellBorderStyle.Single
            grdPos.AdvancedCellBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.Single

            grdPos.AllowUserToResizeColumns = False
            grdPos.AllowUserToResizeRows = False
            grdPos.AllowUserToAddRows = False
            ' Clears the row the grid would otherwise preselect, so nothing appears chosen until
            ' the user clicks.
            grdPos.ClearSelection()
        Catch ex As Exception
            strMsgLog = "Asignar_PrmGrdPos - " & ex.Message
            Grabar_ErrLog()
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same look and behaviour as Asignar_PrmGrdPos, here to grdEmp.
    ''' </summary>
    Private Sub Asignar_PrmGrdEmp()
        Try
            Dim dtgStyle As New DataGridViewCellStyle
            dtgStyle.BackColor = Color.WhiteSmoke

            grdEmp.AlternatingRowsDefaultCellStyle = dtgStyle
            grdEmp.SelectionMode = DataGridViewSelectionMode.FullRowSelect

            grdEmp.RowHeadersVisible = False
            grdEmp.ColumnHeadersVisible = True

            grdEmp.BorderStyle = BorderStyle.Fixed3D
            grdEmp.AdvancedCellBorderStyle.Left = DataGridViewAdvancedCellBorderStyle.Single
            grdEmp.AdvancedCellBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.Single

            grdEmp.AllowUserToResizeColumns = False
            grdEmp.AllowUserToResizeRows = False
            grdEmp.AllowUserToAddRows = False
            grdEmp.ClearSelection()
        Catch ex As Exception
            strMsgLog = "Actualiza_Pantalla - " & ex.Message
            Grabar_ErrLog()
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same look and behaviour as Asignar_PrmGrdPos, here to grdCta.
    ''' </summary>
    Private Sub Asignar_PrmGrdCta()
        Try
            Dim dtgStyle As New DataGridViewCellStyle
            dtgStyle.BackColor = Color.WhiteSmoke

            grdCta.AlternatingRowsDefaultCellStyle = dtgStyle
            grdCta.SelectionMode = DataGridViewSelectionMode.FullRowSelect

            grdCta.RowHeadersVisible = False
            grdCta.ColumnHeadersVisible = True

            grdCta.BorderStyle = BorderStyle.Fixed3D
            grdCta.AdvancedCellBorderStyle.Left = DataGridViewAdvancedCellBorderStyle.Single
            grdCta.AdvancedCellBorderStyle.Right = DataGridViewAdvancedCellBorderStyle.Single

            grdCta.AllowUserToResizeColumns = False
            grdCta.AllowUserToResizeRows = False
            grdCta.AllowUserToAddRows = False
            grdCta.ClearSelection()
        Catch ex As Exception
            strMsgLog = "Asignar_PrmGrdCta - " & ex.Message
            Grabar_ErrLog()
        End Try
    End Sub

    ''' <summary>
    ''' Loads every row of vwPos into davPos2, which Actualizar_CnxPos walks on each pass. The
    ''' connection lives only for this call.
    ''' </summary>
    Private Sub Leer_Pos2()
        Try
            ' The connection string is set again on every call because the Finally block closes
            ' and disposes cnnBDPos2 each time.
            cnnBDPos2.ConnectionString = modstrcnnBDPdv
            cnnBDPos2.Open()

            strPos2 = "SELECT * FROM vwPos "
            dapPos2.SelectCommand = New SqlClient.SqlCommand(strPos2, cnnBDPos2)

            dasPos2 = New DataSet()
            dapPos2.Fill(dasPos2, "tabPos2")
            ' Actualizar_CnxPos reads davPos2 after this method returns, so the view must point at
            ' the filled table before the Finally block runs.
            datPos2 = dasPos2.Tables("tabPos2")

            If Not dasPos2 Is Nothing Then
                davPos2 = New DataView()
                davPos2 = dasPos2.Tables("tabPos2").DefaultView
            End If
        Catch ex As Exception
            strMsgLog = "ERROR 12 Leer_Pos2 - " & ex.Message
            Grabar_ErrLog()
        Finally
            dapPos2.Dispose()
            dasPos2.Dispose()
            cnnBDPos2.Close()
            cnnBDPos2.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Finds the PdvPos row for strNumPos. It sets bolExistePos, strServerPosSta (column 3) and
    ''' strIpPosN (column 13), which Verificar_Pos then reads.
    ''' </summary>
    Private Sub Leer_PosNum()
        'Carga el archivo Pos
        strIpPosN = ""
        strServerPosSta = ""

        Try
            ' The flag is reset inside the Try. If the connection or query fails, the terminal is
            ' reported as unknown ("01") rather than keeping a value from an earlier request.
            bolExistePos = False

            cnnBDPosN.ConnectionString = modstrcnnBDPdv
            cnnBDPosN.Open()

            strPosN = "SELECT * FROM PdvPos WHERE PdvPos_Cve = @PdvPos_Cve"

            cmdPosN = New SqlClient.SqlCommand(strPosN, cnnBDPosN)
            ' The terminal number goes in as a parameter, unlike the string-built queries
            ' elsewhere in this class.
            cmdPosN.Parameters.AddWithValue("@PdvPos_Cve", strNumPos)
            dapPosN.SelectCommand = New SqlClient.SqlCommand(strPosN, cnnBDPosN)
            dapPosN.SelectCommand.Parameters.AddWithValue("@PdvPos_Cve", strNumPos)
            darPosN = cmdPosN.ExecuteReader

            If darPosN.HasRows Then
                If darPosN.Read Then
                    Try
                        ' A null status becomes "0", which Verificar_Pos treats as a free terminal
                        ' and answers "00".
                        strServerPosSta = darPosN.GetString(3).Trim
                    Catch ex As Exception
                        strServerPosSta = "0"
                    End Try

                    Try
                        ' Column 13 is read by position as the stored IP. A null leaves it empty.
                        strIpPosN = darPosN.GetString(13).Trim
                    Catch ex As Exception
                        strIpPosN = ""
                    End Try

                    bolExistePos = True
                End If
            End If
        Catch ex As Exception
            strMsgLog = "ERROR 13 Leer_PosNum - " & ex.Message
            Grabar_ErrLog()
        Finally
            cmdPosN.Dispose()
            dapPosN.Dispose()
            ' The reader is closed only when ExecuteReader actually produced one.
            If Not darPosN Is Nothing Then darPosN.Close()
            cnnBDPosN.Close()
            cnnBDPosN.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Writes the status and IP decided for one vwPos row back to PdvPos, using strPosStaCnx,
    ''' strIpPosCnx and strNumPosCnx. It runs inside the Actualizar_CnxPos loop, which must have
    ''' opened cnnBDPdvCnxPos and filled those fields for the current row. The update itself is
    ''' carried out by Actualiza_Sta.
    ''' </summary>
    Private Sub Actualizar_Sta()
        'PdvPos: Actualiza Status y Ip de la Caja
        strPdv = "UPDATE PdvPos SET PdvPos_Sta = @PdvPos_Sta" & _
            " ,PdvPos_Ip = @PdvPos_Ip" & _
            " WHERE PdvPos_Cve = @PdvPos_Cve"

        dapPdv.UpdateCommand = New SqlClient.SqlCommand(strPdv, cnnBDPdvCnxPos)
        dapPdv.UpdateCommand.Parameters.AddWithValue("@PdvPos_Sta", strPosStaCnx)
        dapPdv.UpdateCommand.Parameters.AddWithValue("@PdvPos_Ip", strIpPosCnx)
        dapPdv.UpdateCommand.Parameters.AddWithValue("@PdvPos_Cve", strNumPosCnx)

        Actualiza_Sta()
    End Sub

    ''' <summary>
    ''' Marks the terminal that just passed Verificar_Pos as status "1". It records the caller's
    ''' address taken from the socket (strNumIpPos), then passes the command to Actualiza_Sta1 on
    ''' cnnBDPdv2.
    ''' </summary>
    Private Sub Actualizar_Sta1()
        'PdvPos2: Actualiza Status y Ip de la Caja
        strPdv2 = "UPDATE PdvPos SET PdvPos_Sta = @PdvPos_Sta" & _
            " ,PdvPos_Ip = @PdvPos_Ip" & _
            " WHERE PdvPos_Cve = @PdvPos_Cve"

        dapPdv2.UpdateCommand = New SqlClient.SqlCommand(strPdv2, cnnBDPdv2)
        ' The status is always "1" here because this path runs only after Verificar_Pos answered
        ' "00".
        dapPdv2.UpdateCommand.Parameters.AddWithValue("@PdvPos_Sta", "1")
        dapPdv2.UpdateCommand.Parameters.AddWithValue("@PdvPos_Ip", strNumIpPos)
        dapPdv2.UpdateCommand.Parameters.AddWithValue("@PdvPos_Cve", strNumPos)

        Actualiza_Sta1()
    End Sub

    ''' <summary>
    ''' Server side of the terminal handshake. It listens on intPuerto on every local address and
    ''' handles one client at a time. For each client it reads one encrypted terminal number, checks
    ''' it with Verificar_Pos, and writes back the encrypted strRespuesta. The local bolRunning is
    ''' separate from the bolRunning that Actualizar_CnxPos tests.
    ''' </summary>
    Public Sub Listen_Service()
        Dim bolRunning As Boolean
        Dim bytReceived() As Byte
        Dim streamToClient As System.Net.Sockets.NetworkStream
        Dim bytSend() As Byte
        Dim tcpClient As System.Net.Sockets.TcpClient = Nothing

        Try
            'Indicates the state (started or stopped) of the service
            bolRunning = True
            'Asigna un objeto de tipo TcpListener a la propiedad ServerSocket
            'Define el número de puerto en el que el Listener va a buscar las solicitudes de conexión
            'Invoca al método Start() del objeto ServerSocket
            ServerSocket = New System.Net.Sockets.TcpListener(System.Net.IPAddress.Any, intPuerto)
            ' Start must come before AcceptTcpClient, which blocks this thread until a client
            ' connects.
            ServerSocket.Start()


            'Continuously look for new connections
            While bolRunning = True
                Try
                    'Fuerza el bloqueo de los intentos de conexión hasta que se haya recibido y aceptado una conexión
                    'Rechaza la conexión si su remota punto de conexión excede el tiempo de espera
                    tcpClient = ServerSocket.AcceptTcpClient
                    ' A client that connects but sends nothing makes Read fail after 10 seconds.
                    ' The inner Catch then closes it, and the loop keeps listening.
                    tcpClient.ReceiveTimeout = 10000
                    tcpClient.SendTimeout = 10000
                    ' Keeps only the text before the first colon of the host:port endpoint, which
                    ' is the address that Actualizar_Sta1 stores.
                    strNumIpPos = tcpClient.Client.RemoteEndPoint.ToString.Split(":")(0)

                    'Gets the client's Network stream (this allows us to send and receive data)
                    streamToClient = tcpClient.GetStream()

                    'Lee y Muestra el flujo completo de la red usando un buffer
                    ReDim bytReceived(tcpClient.ReceiveBufferSize)
                    ' The whole request is taken from a single Read. The buffer is one byte larger
                    ' than ReceiveBufferSize because ReDim gives an upper bound, not a length.
                    streamToClient.Read(bytReceived, 0, tcpClient.ReceiveBufferSize)
                    ' Trimming zero characters removes the unused, zero-filled tail of the buffer
                    ' before decryption.
                    strNumPos = System.Text.Encoding.ASCII.GetString(bytReceived).Trim(Chr(0))

                    'Desencripta el número de caja
                    strNumPos = FuncCls.DecryptPassword(strNumPos)

                    ' If the check is skipped or throws, the client still gets an answer, made by
                    ' encrypting an empty string.
                    strRespuesta = ""
                    'Verifica Número de Caja
                    Try
                        ' While bolCierreThread is True, requests are accepted but never checked.
                        If bolCierreThread = False Then
                            Verificar_Pos(strNumPos)
                        End If
                    Catch ex As Exception
                    End Try

                    ' The reply is encrypted and ASCII-encoded, the mirror of how the request was
                    ' decoded. Verificar_Cnx_a_Pos expects the same format on its side.
                    strRespuesta = FuncCls.EncryptPassword(strRespuesta)
                    bytSend = System.Text.ASCIIEncoding.ASCII.GetBytes(strRespuesta)
                    streamToClient.Write(bytSend, 0, bytSend.Length)
                    tcpClient.Close()
                Catch ex As Exception
                    ' Any socket or decryption failure drops only this client.
                    If tcpClient IsNot Nothing Then tcpClient.Close()
                End Try
            End While

            ServerSocket.Stop()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Decides the answer code for a terminal asking to connect. "03" means the authorised count is
    ''' already reached, "01" means the number is not in PdvPos, "02" means PdvPos already shows a
    ''' non-zero status, and "00" means it may connect. Only "00" updates PdvPos and refreshes the
    ''' screen.
    ''' </summary>
    Private Sub Verificar_Pos(ByVal strValor As String)
        'Lectura de Servidor Local
        'aSta de vwPos cuenta las cajas con status = 1
        Try
            cnnBDSum.ConnectionString = modstrcnnBDPdv
            cnnBDSum.Open()

            strSum = "SELECT COUNT(aCve) FROM vwPos WHERE aSta = " & PreparaStr("1")

            cmdSum = New SqlClient.SqlCommand(strSum, cnnBDSum)
            Try
                ' A failed count becomes 0. If the connection itself fails, intPos keeps its last
                ' value, and Actualizar_CnxPos also writes this field.
                intPos = cmdSum.ExecuteScalar()
            Catch ex As Exception
                intPos = 0
            End Try
        Catch ex As Exception
        Finally
            cnnBDSum.Close()
            cnnBDSum.Dispose()
        End Try

        strStatus = "00"
        ' With mPosAut "5" and 5 active terminals, 6 > 5 gives "03". With 4 active, 5 is not > 5,
        ' so the lookup goes ahead. A non-numeric mPosAut has a Val of 0, which makes every
        ' request "03".
        If intPos + 1 > Val(mPosAut) Then
            strStatus = "03"
        Else
            ' Leer_PosNum reads the field strNumPos, so the number must be copied there first.
            strNumPos = strValor
            'Lectura de archivo PdvPos - Según el Número de aCve
            Leer_PosNum()

            'Si existe la caja en PdvPos
            If bolExistePos Then
                ' Only a stored status of exactly "0" counts as free. Any other value, including
                ' "1", gives "02".
                If strServerPosSta = "0" Then
                    strStatus = "00"
                Else
                    strStatus = "02"
                End If
            Else
                strStatus = "01"
            End If
        End If
        strRespuesta = strStatus

        'Actualiza el status de la caja, si no está asignado al servidor local
        If strStatus = "00" Then
            ' Must run before strNumPos or strNumIpPos is overwritten by the next client, since
            ' Actualizar_Sta1 reads both.
            Actualizar_Sta1()

            ' This method runs on the listener thread, so the screen refresh is queued to the
            ' form's UI thread rather than called directly.
            Me.BeginInvoke(invActualiza_Pantalla)
        End If
    End Sub

    ''' <summary>
    ''' Background loop that rebuilds every terminal's status. On each pass it reloads vwPos and
    ''' probes each active, non-manual terminal over the network. Terminals that answer with their
    ''' own number get status "1" up to the mPosAut limit, the rest get "0", and each result is
    ''' written through Actualizar_Sta. The loop then pauses for intSleep and refreshes the screen.
    ''' </summary>
    Public Sub Actualizar_CnxPos()
        While bolRunning = True
            If bolCierreThread = False Then
                'Carga el archivo vwPos
                Leer_Pos2()

                Try
                    cnnBDPdvCnxPos.ConnectionString = modstrcnnBDPdv
                    cnnBDPdvCnxPos.Open()

                    ' The count restarts on each pass, so the limit goes to the first terminals
                    ' that answer, in view order.
                    intPos = 0
                    For intI = 0 To davPos2.Count - 1
                        Try
                            ' Trim on a null column throws, so a null key or IP becomes an empty
                            ' string.
                            strNumPosCnx = davPos2.Item(intI)("aCve").Trim
                        Catch ex As Exception
                            strNumPosCnx = ""
                        End Try

                        Try
                            strIpPosCnx = davPos2.Item(intI)("aIp").Trim
                        Catch ex As Exception
                            strIpPosCnx = ""
                        End Try

                        Try
                            strVecPosX = davPos2.Item(intI)("aVec")
                        Catch ex As Exception
                            ' A missing or null flag string becomes 200 zeros. That means not
                            ' cancelled and not manual, so such a row is still probed.
                            strVecPosX = StrDup(200, "0")
                        End Try

                        'Verifica si la caja está cancelada
                        If Mid(strVecPosX, 83, 1) = "1" Then
                        Else
                            'Verifica si la caja es manual
                            If Mid(strVecPosX, 72, 1) = "0" Then
                                ' Reached only when position 83 of aVec is not "1" and position 72
                                ' is "0". The reply counts as confirmed when its text before the
                                ' first ";" equals the terminal number.
                                Try
                                    'Verifica que no exista la misma caja y misma IP
                                    If Verificar_Cnx_a_Pos(strNumPosCnx, strIpPosCnx).ToString.Split(";")(0) = strNumPosCnx Then
                                        ' With mPosAut "3", the first three terminals that answer
                                        ' get "1", and a fourth gets "0" even though it answered.
                                        If intPos + 1 > Val(mPosAut) Then
                                            strPosStaCnx = "0"
                                        Else
                                            intPos = intPos + 1
                                            strPosStaCnx = "1"
                                        End If
                                    Else
                                        ' "XX" from a failed probe, an empty reply for a row
                                        ' without an IP, or a different number all set the
                                        ' terminal to "0".
                                        strPosStaCnx = "0"
                                    End If
                                Catch ex As Exception
                                    strMsgLog = "ERROR 16a Actualizar_CnxPos - N:" & strNumPosCnx & "  Ip:" & strIpPosCnx & " - " & ex.Message
                                    Grabar_ErrLog()
                                End Try

                                ' The status is written for every probed row, including one whose
                                ' probe raised an exception.
                                Actualizar_Sta()
                            End If
                        End If
                    Next

                    cnnBDPdvCnxPos.Close()
                    cnnBDPdvCnxPos.Dispose()
                    Threading.Thread.Sleep(intSleep)
                Catch ex As Exception
                    strMsgLog = "ERROR 16 Actualizar_CnxPos - N:" & strNumPosCnx & "  Ip:" & strIpPosCnx & " - " & ex.Message
                    Grabar_ErrLog()
                Finally
                    cnnBDPdvCnxPos.Close()
                    cnnBDPdvCnxPos.Dispose()
                End Try

                ' Queued to the UI thread because this loop runs off it.
                Me.BeginInvoke(invActualiza_Pantalla)
            End If
        End While
    End Sub

    ''' <summary>
    ''' Client side of the handshake, used to probe one terminal. It returns the terminal's
    ''' decrypted reply. It returns an empty string when there is no IP, and "XX" when the
    ''' connection, the stream or the number conversion fails.
    ''' </summary>
    Public Function Verificar_Cnx_a_Pos(ByVal strNumPosCnx As String, ByVal strIP As String)

        ' A VB string compared with Nothing is also equal to "", so rows with an empty IP return
        ' "" without a connection attempt.
        If strIP = Nothing Then
            Return ""
        End If
        Dim strNumPosCod As String = String.Empty
        'Encriptación de número de caja
        strNumPosCod = strNumPosCnx.PadLeft(2, "0")
        Dim tcpClient As System.Net.Sockets.TcpClient
        Dim clientStream As System.Net.Sockets.NetworkStream
        Dim strHost As String
        Dim intPuertoCnx As Integer
        Dim bytReceived() As Byte
        Dim strReceived As String
        Dim bytSend() As Byte

        Try
            tcpClient = New System.Net.Sockets.TcpClient()
            strHost = strIP
            ' Each terminal listens on its own port: with intPuerto 5000, terminal "7" is reached
            ' on 5007. A non-numeric number throws here and gives "XX".
            intPuertoCnx = intPuerto + CType(strNumPosCnx, Integer)
            tcpClient.Connect(strHost, intPuertoCnx)

            clientStream = tcpClient.GetStream
            If clientStream.CanWrite And clientStream.CanRead Then
                strNumPosCod = FuncCls.EncryptPassword(strNumPosCod)
                'Envio del Número PdvPos
                bytSend = System.Text.Encoding.ASCII.GetBytes(strNumPosCod)
                clientStream.Write(bytSend, 0, bytSend.Length)
                ReDim bytReceived(tcpClient.ReceiveBufferSize)
                ' The reply is taken from a single Read, like the request in Listen_Service, and
                ' the zero padding is trimmed before decryption.
                clientStream.Read(bytReceived, 0, tcpClient.ReceiveBufferSize)
                strReceived = System.Text.Encoding.ASCII.GetString(bytReceived).Trim(Chr(0))
                strReceived = FuncCls.DecryptPassword(strReceived)
                Return strReceived
            Else
                If clientStream.CanRead = False Then
                    tcpClient.Close()
                ElseIf clientStream.CanWrite = False Then
                    tcpClient.Close()
                End If
                Return "XX"
            End If
        Catch ex As Exception
            Return "XX"
        Finally
            ' Runs after each Return as well, so the socket is closed on every path.
            If tcpClient IsNot Nothing Then tcpClient.Close()
        End Try
    End Function

    ''' <summary>
    ''' Any non-empty result from PruebaConexion_BDPdv ends the whole process. It logs the event,
    ''' shows a notice for intSleep milliseconds, and then End terminates the application.
    ''' </summary>
    Private Sub Verifica_cnxBdPdv()
        If PruebaConexion_BDPdv("", "", "") <> "" Then
            Beep()
            strMsgLog = "CIERRA SERVIDOR POS - No hay conexión a la Base de Datos BDPdv..."
            Grabar_SvrLog()
            Dim frmMsgConec As New frmSvr_msgConec
            frmMsgConec.Show("No hay conexión a la Base de Datos BDPdv...")
            Threading.Thread.Sleep(intSleep)
            frmMsgConec.Close()
            End
        End If
    End Sub

    ''' <summary>
    ''' Decides whether this machine may run as the backup server when BDPdv cannot be reached. It
    ''' checks the flags at positions 7 and 8 of mAutPdv and position 66 of mVecPdv, the PosBak.txt
    ''' marker and the FecBak.txt date. Every rejecting branch calls Cerrar_Svr and then End. If all
    ''' checks pass, it points modSvrSql at the backup server and reconnects.
    ''' </summary>
    Private Sub Verifica_cnxBdPdv2()
        'VERSIÓN CON REVISIÓN DEL SERVIDOR: Por lo pronto no se usa
        'Verifica la licencia autorizada de SybeDex\Pdv
        'Si programa servidor de respaldo
        If Not File.Exists(Mid(CurDir, 1, 2) & "\SybeDex\Pdv\" & "PosBak.txt") Then
            'Invoca la granulosidad
            Leer_AutBak()

            'serv_sie: Podería haber autorización en archivo de respaldos, pero estaría bloqueado ese servidor
            If Mid(mAutPdv, 8, 1) = "1" Then
                'este es servidor de respaldo y sólo debe estar activo esa opción
                strMsgLog = "Licencia autorizada sólo servidor respaldos..."
                ' End stops the process at once, so nothing after Cerrar_Svr in this method runs.
                Cerrar_Svr()
                End
            Else
                Try
                    Kill(Mid(CurDir, 1, 2) & "\SybeDex\Pdv\" & "PosBak.txt")
                Catch ex As Exception
                End Try
            End If
        End If

        'Verifica si hay conexión de BDPdv
        If PruebaConexion_BDPdv("", "", "") <> "" Then
            'serv_sie: Licencia autorizada en archivo de respaldos, sólo si éste está abierto
            Leer_AutBak()
            ' Position 7 allows a backup server at all. Position 66 of mVecPdv must also be "1"
            ' before the backup data is read.
            If Mid(mAutPdv, 7, 1) = "1" Then
                'servidor de respaldo
                If Mid(mVecPdv, 66, 1) = "1" Then
                    Leer_SvrBak()

                    Try
                        ' Mid never throws for a short string, so a line under 6 characters gives
                        ' a shorter key rather than an exception.
                        strClaveLicencia = Mid(strLinea, 1, 6)
                    Catch ex As Exception
                        strClaveLicencia = ""
                    End Try

                    'Es servidor de respaldo
                    If File.Exists(Mid(CurDir, 1, 2) & "\SybeDex\Pdv\" & "PosBak.txt") Then
                        'solo es servidor de respaldo
                        If Mid(mAutPdv, 8, 1) <> "1" Then
                            strMsgLog = "Licencia autorizada sólo servidor respaldos..."
                            Cerrar_Svr()
                            End
                        End If

                        Leer_FecBak()
                        Try
                            ' The text is converted to a date here. An empty or unparsable value
                            ' falls back to 90 days ago, which then fails the date check below.
                            datFecBak = strFecBak
                        Catch ex As Exception
                            datFecBak = Today.AddDays(-90)
                        End Try
                        'Cuidar que la fecha sea menor pero igual a la de autorización
                        If Today.Date > datFecBak Then
                            ' A FecBak date equal to today still passes. Only a later day closes
                            ' the server.
                            strMsgLog = "Servidor de respaldo excedió fecha autorizada..."
                            Cerrar_Svr()
                            End
                        End If

                        'Asignar modSvrSql
                        Asignar_modSvrSql()
                        ' Panels(4) is the fifth status-bar panel.
                        sbaPrincipal.Panels(4).Text = modSvrSql

                        Conectar_BdPdv()
                    Else
                        'No es servidor de respaldo
                        strMsgLog = "No es servidor de respaldo..."
                        Cerrar_Svr()
                        End
                    End If
                Else
                    ' Reached when position 66 of mVecPdv is not "1".
                    strMsgLog = "No hay conexión a la Base de Datos BDPdv..." & modstrcnnBDPdv
                    Cerrar_Svr()
                    End
                End If
            Else
                'rollb2: No está autorizado en servidor de respaldo
                strMsgLog = "No hay conexión a la Base de Datos BDPdv..." & modstrcnnBDPdv
                ' Reached when position 7 of mAutPdv is not "1".
                Cerrar_Svr()
                End
            End If
        End If
        Beep()
    End Sub

    ''' <summary>
    ''' Reads only the first line of FecBak.txt, on the drive of the current directory. A missing
    ''' file leaves strFecBak empty, and so does an empty file, because ReadLine then returns
    ''' Nothing and TrimEnd throws.
    ''' </summary>
    Private Sub Leer_FecBak()
        strFecBak = ""

        Try
            objStreamReader = New StreamReader(Mid(CurDir, 1, 2) & "\SybeDex\Pdv\" & "FecBak.txt")
            strFecBak = objStreamReader.ReadLine.TrimEnd()

            objStreamReader.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Asignar_modSvrSql()
        Try
            ' Takes everything after the 6-character license key. For example, "ABC123SRV1" gives
            ' "SRV1".
            modSvrSql = Mid(strLinea, 7)
        Catch ex As Exception
            modSvrSql = ""
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites VecBak.txt so it holds a single line built from mAutPdv.
    ''' </summary>
    Private Sub Crear_AutPdv()
        Try
            ' The old file is removed first because the writer below opens in append mode.
            File.Delete(Mid(CurDir, 1, 2) & "\SybeDex\Pdv\" & "VecBak.txt")
        Catch ex As Exception
        End Try

        Try
            Dim swrVecBak As StreamWriter

            swrVecBak = My.Computer.FileSystem.OpenTextFileWriter(Mid(CurDir, 1, 2) & "\SybeDex\Pdv\" & "VecBak.txt", True)
            swrVecBak.WriteLine(mAutPdv, False)
            swrVecBak.Close()
        Catch ex As Exception
        End Try
    End Sub

End Class
