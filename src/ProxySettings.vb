Imports system.IO
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.Text
Public Class ProxySettings
    Dim var_PUserName, var_PPassword, var_RemoteURL, var_PServerIP, var_PPORT, var_Domain As String
    Public Const FILE_PARAMETERS As String = "Settings.ini"
    Dim x, tempascii, y, tempbit, binary_string, temp

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        txtdomainname.Text = ""
        txt_PUserName.Text = ""
        txt_PPassword.Text = ""
        txt_PPort.Text = ""
        txt_PServerIP.Text = ""
        txt_RemoteURL.Text = ""
        Me.Close()
    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim Objcomm As New Communication
        var_Domain = encrypts(txtdomainname.Text, txtdomainname.Text.Length)
        var_PUserName = encrypts(txt_PUserName.Text, txt_PUserName.Text.Length)
        var_PPassword = encrypts(txt_PPassword.Text, txt_PPassword.Text.Length)
        var_RemoteURL = encrypts(txt_RemoteURL.Text, txt_RemoteURL.Text.Length)

        var_PServerIP = encrypts(txt_PServerIP.Text & ":" & txt_PPort.Text, txt_PServerIP.Text.Length + txt_PPort.Text.Length + 1)

        fileupdate()
    End Sub
    Public Sub fileupdate1()
        Try
            Dim reader As New System.IO.StreamReader(FILE_PARAMETERS)
            Dim _dt As New DataTable
            Dim _dc As New DataColumn("first")
            _dt.Columns.Add(_dc)
            _dc = New DataColumn("secod")
            _dt.Columns.Add(_dc)
            Dim strLine As String
            Dim str() As String
            Do While reader.Peek() > -1
                strLine = reader.ReadLine()
                str = Split(strLine, "=", 2)
                _dt.Rows.Add(New Object() {str(0), If(str.Length > 1, str(1), Nothing)})
            Loop
            reader.Dispose()
            reader.Close()
            Dim fs As FileStream
            Dim sr As StreamWriter
            fs = System.IO.File.Open(FILE_PARAMETERS, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
            sr = New StreamWriter(fs)


            For attr = 0 To _dt.Rows.Count - 1
                If _dt.Rows(attr).Item(0).ToString = "Proxy" Then
                    sr.WriteLine("Proxy=Y")
                    sr.WriteLine("Domain=" + var_Domain)
                    sr.WriteLine("ProxyUserName=" + var_PUserName)
                    sr.WriteLine("proxyPassword=" + var_PPassword)
                    sr.WriteLine("RemoteWEBAddress=" + var_RemoteURL)
                    sr.WriteLine("proxyserverAndPort" + "=" + var_PServerIP & ":" & var_PPORT)
                End If
            Next

            sr.Flush()
            sr.Close()
            fs.Close()
            MessageBox.Show("Proxy has been created successfully. Please restart the OTD Exe.", "Information")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error")
        End Try
    End Sub
    Public Sub fileupdate()
        Dim reader As New System.IO.StreamReader(FILE_PARAMETERS)
        Dim _dt As New DataTable
        Dim _dc As New DataColumn("first")
        _dt.Columns.Add(_dc)
        _dc = New DataColumn("secod")
        _dt.Columns.Add(_dc)
        Dim strLine As String
        Dim str() As String
        Do While reader.Peek() > -1
            strLine = reader.ReadLine()
            str = Split(strLine, "=", 2)
            _dt.Rows.Add(New Object() {str(0), If(str.Length > 1, str(1), Nothing)})
        Loop
        reader.Dispose()
        reader.Close()
        Dim sr As TextWriter
        Dim lProxyWritten As Boolean = False
        sr = New StreamWriter(FILE_PARAMETERS)
        For attr = 0 To _dt.Rows.Count - 1
            If _dt.Rows(attr).Item(0).ToString.Trim.ToUpper = "PROXY" Then
                sr.WriteLine(_dt.Rows(attr).Item(0).ToString() & "=" & "Y")
                sr.WriteLine("Domain=" + var_Domain)
                sr.WriteLine("ProxyUserName=" + var_PUserName)
                sr.WriteLine("proxyPassword=" + var_PPassword)
                sr.WriteLine("RemoteWEBAddress=" + var_RemoteURL)
                sr.WriteLine("proxyserverAndPort" + "=" + var_PServerIP & ":" & var_PPORT)
                lProxyWritten = True
            ElseIf Not (lProxyWritten AndAlso Array.IndexOf({"DOMAIN", "PROXYUSERNAME", "PROXYPASSWORD", "REMOTEWEBADDRESS", "PROXYSERVERANDPORT"}, _dt.Rows(attr).Item(0).ToString.Trim.ToUpper) >= 0) Then
                ' The lines after the Proxy line are kept, but for the proxy lines that the block above replaces.
                sr.WriteLine(_dt.Rows(attr).Item(0).ToString() & If(_dt.Rows(attr).IsNull(1), "", "=" & _dt.Rows(attr).Item(1).ToString()))
            End If
        Next
        sr.Close()
        If lProxyWritten Then
            MessageBox.Show("Proxy has been created successfully. Please restart the OTD Exe.", "Information")
            System.Diagnostics.Process.Start(Application.ExecutablePath)
            Application.Exit()
        End If
    End Sub

    Public Function encrypts(ByVal mystring As Object, ByVal MyMax As Object) As String
        On Error GoTo MyError
        Dim addchr As Integer
        Dim mychr As String
        For x = 1 To MyMax
            mychr = Mid(mystring, x, 1)
            addchr = Asc(mychr)
            addchr = addchr + 10
            encrypts = encrypts & Chr(addchr)
        Next
        Exit Function
MyError:
    End Function
    Public Function decrypts(ByVal mystring As Object, ByVal MyMax As Object) As String
        On Error GoTo MyError
        Dim addchr As Integer
        Dim mychr As String
        For x = 1 To MyMax
            mychr = Mid(mystring, x, 1)
            addchr = Asc(mychr)
            addchr = addchr - 10
            decrypts = decrypts & Chr(addchr)
        Next
        Exit Function
MyError:
    End Function
    Public Function stringtobinary(ByVal mystring As Object, ByVal maxlength As Object) As String
        'Convert Characters to binary

        '1. get the first letter of string
        '2. convert it to ascii
        '3. convert the number to binary representation
        Dim multiplyarea As Integer
        temp = ""
        For x = 1 To maxlength
            multiplyarea = 1
            binary_string = ""
            tempascii = Asc(Mid(mystring, x, 1))
            For y = 1 To 8
                tempbit = tempascii And multiplyarea
                If tempbit > 0 Then
                    binary_string = 1 & binary_string
                Else
                    binary_string = 0 & binary_string
                End If
                multiplyarea = multiplyarea * 2
            Next 'end of y loop
            temp = temp & rev(binary_string)
        Next 'end of x loop
        Return temp

    End Function
    Public Function binarytostring(ByVal mystring As Object) As String
        Dim multiply, total As Integer 'decared multiply as integer for processing "2 times" each time
        Dim new_string, get8bit As String
        total = 0
        multiply = 128
        For x = 1 To Len(mystring) Step 8
            get8bit = rev(Mid(mystring, x, 8))

            For y = 1 To 8
                total = total + (Mid(get8bit, y, 1) * multiply)
                multiply = multiply / 2
            Next
            multiply = 128
            new_string = new_string + Chr(total)
            total = 0
        Next
        Return new_string
    End Function
    Public Function stringtooctal(ByVal mystring As Object, ByVal maxlength As Object) As String
        Dim tempstring As String
        Dim mystring2, selection As Integer 'declared selection as integer for processing "2 times" each time
        Dim multiplyarea As Integer
        Dim octalstring As String
        For x = 1 To maxlength
            multiplyarea = 7
            mystring2 = Asc(Mid(mystring, x, 1))
            For y = 1 To 3
                selection = mystring2 And multiplyarea
                If selection > 0 Then
                    tempstring = 7 * selection / multiplyarea & tempstring
                Else
                    tempstring = 0 & tempstring
                End If
                multiplyarea = multiplyarea * 8
            Next
            octalstring = octalstring & tempstring
            tempstring = ""
        Next
        Return octalstring
    End Function
    Public Function octaltostring(ByVal mystring As Object, ByVal maxlength As Object) As String
        Dim new_string, get3bit As String
        Dim total, multiply As Integer
        total = 0
        multiply = 64
        For x = 1 To Len(mystring) Step 3
            get3bit = Mid(mystring, x, 3)
            For y = 1 To 3
                total = total + (Mid(get3bit, y, 1) * multiply)
                multiply = multiply / 8
            Next
            multiply = 64
            new_string = new_string + Chr(total)
            total = 0
        Next
        Return new_string
    End Function
    Public Function stringtohex(ByVal mystring As Object, ByVal maxlength As Object) As String
        Dim tempstring As String
        Dim mystring2, selection, digit As Integer
        Dim multiplyarea As Integer
        Dim hexstring As String
        Dim thehex(6) As String
        thehex(0) = "A"
        thehex(1) = "B"
        thehex(2) = "C"
        thehex(3) = "D"
        thehex(4) = "E"
        thehex(5) = "F"
        For x = 1 To maxlength
            multiplyarea = 15
            mystring2 = Asc(Mid(mystring, x, 1))
            For y = 1 To 2
                selection = mystring2 And multiplyarea
                digit = 15 * selection / multiplyarea
                If digit >= 10 Then
                    tempstring = thehex(digit - 10) & tempstring
                Else
                    tempstring = digit & tempstring
                End If
                multiplyarea = multiplyarea * 16
            Next
            hexstring = hexstring & tempstring
            tempstring = ""
        Next
        Return hexstring
    End Function
    Public Function hextostring(ByVal mystring As Object, ByVal maxlength As Object) As String
        Dim new_string, get2bit, letter As String
        Dim total, multiply, digit As Integer
        total = 0
        multiply = 16
        For x = 1 To Len(mystring) Step 2
            get2bit = Mid(mystring, x, 2)
            For y = 1 To 2
                letter = Mid(get2bit, y, 1)
                If letter = "A" Then
                    digit = 10
                ElseIf letter = "B" Then
                    digit = 11
                ElseIf letter = "C" Then
                    digit = 12
                ElseIf letter = "D" Then
                    digit = 13
                ElseIf letter = "E" Then
                    digit = 14
                ElseIf letter = "F" Then
                    digit = 15
                Else
                    digit = Val(Mid(get2bit, y, 1))
                End If
                total = total + (digit * multiply)
                multiply = multiply / 16
            Next
            multiply = 16
            new_string = new_string + Chr(total)
            total = 0
        Next
        Return new_string
    End Function
    Public Function hexoctal(ByVal mystring As Object, ByVal maxlength As Object)

    End Function

    Public Function revbine(ByVal mystring As Object, ByVal maxlength As Object)

    End Function
    Public Function rev(ByVal mybinary As Object)
        Dim reversed As String = ""
        For bit As Integer = 1 To 8
            reversed = Mid(mybinary, bit, 1) & reversed
        Next
        Return reversed
    End Function

    'Constant key to perform the DES based encryption, you can change this key to some other
    Const EncryptionKey As String = "abcdefgh"
    'The key is saved as a byte type array, the size of the key array should be 8 bytes
    Dim key() As Byte = {}
    'The initialization vector is used in the encryption method, the size of which should be the same as the key
    Dim IV() As Byte = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}


    'Function to Decrypt the String using DES based encryption
    Function newDecrypt(ByVal stringToDecrypt As String) As String
        Try
            'Store the string of bytes into the byte array
            Dim inputByteArray(stringToDecrypt.Length) As Byte
            'The key is being read from the encryption key specified above
            key = System.Text.Encoding.UTF8.GetBytes(EncryptionKey.Substring(0, 8))
            'Specifies the method where the method will be used for encryption and not for hashing
            Dim des As New DESCryptoServiceProvider
            'Convert the encrypted string to a byte array
            inputByteArray = Convert.FromBase64String(stringToDecrypt)
            'Create a new memory stream for performing the write operation after the decryption
            Dim ms As New System.IO.MemoryStream
            'Above memory stream is converted to a CryptoStream
            Dim cs As New System.Security.Cryptography.CryptoStream(ms, des.CreateDecryptor(key, IV), System.Security.Cryptography.CryptoStreamMode.Write)
            'write the byte array into the crypto stream to decrypt it
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            Dim encoding As System.Text.Encoding = System.Text.Encoding.UTF8
            'return the decrypted string
            Return encoding.GetString(ms.ToArray)
        Catch ex As Exception
        End Try
    End Function

    'Function to Encrypt String using DES based encryption
    Function newEncrypt(ByVal stringToEncrypt As String) As String
        Try
            'Specify the key to be used, the key is to be read from the key specified at the beginning
            'This key should be same as the fixed key used in the decryption process
            key = System.Text.Encoding.UTF8.GetBytes(EncryptionKey.Substring(0, 8))
            Dim des As New DESCryptoServiceProvider
            'convert the string to byte array
            Dim inputByteArray() As Byte = System.Text.Encoding.UTF8.GetBytes(stringToEncrypt)
            'create a new memory stream for performing the write operation after encryption
            Dim ms As New System.IO.MemoryStream
            'convert the memory stream to CryptoStream
            Dim cs As New System.Security.Cryptography.CryptoStream(ms, des.CreateEncryptor(key, IV), System.Security.Cryptography.CryptoStreamMode.Write)
            'write the byte array which is converted from given string to stream
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            cs.FlushFinalBlock()
            'return the encrypted string after converting into base 64 string
            Return Convert.ToBase64String(ms.ToArray)
        Catch ex As Exception
        End Try
    End Function
End Class
