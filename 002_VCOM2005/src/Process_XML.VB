Imports System.Runtime.InteropServices
Imports System.Text

Public Class Process_XML

    Private pXML As System.Xml.XmlDocument
    Private _error As String = ""
    Private xPath As String = ""

    ''' <summary>
    ''' Process_XML objectDescription()
    ''' </summary>
    Public Sub New()
        Try
            pXML = New System.Xml.XmlDocument
            pXML.Load(_dir.ConfigVCOM)
        Catch
            _error = Err.Description
        End Try
    End Sub

    ''' <summary>
    ''' Process_XML objectDescription(xPath As System.String)
    ''' </summary>
    ''' <param name="xPath"></param>
    Public Sub New(ByVal xPath As String)
        Try
            Me.xPath = xPath
            pXML = New System.Xml.XmlDocument
            pXML.Load(xPath)
        Catch
            _error = Err.Description
        End Try
    End Sub

    ''' <summary>
    ''' Gets Process_XML.Error()
    ''' </summary>
    ReadOnly Property ErrMessage As String
        Get
            Return _error
        End Get
    End Property

    ''' <summary>
    ''' Process_XML.XmlNodeValue(sNode As System.String, sParentNode As System.String) As System.String
    ''' </summary>
    ''' <param name="sNode"></param>
    ''' <param name="sParentNode"></param>
    ''' <returns></returns>
    Public Function XmlNodeValue(sNode As String, sParentNode As String, Optional ByVal default_value As String = "") As String
        Dim xNode As System.Xml.XmlNode
        Dim xPath As String = ""
        If sParentNode <> "" Then
            xPath = _separ + sParentNode + _separ + sNode
        Else
            xPath = _separ + sNode
        End If
        xNode = pXML.SelectSingleNode(xPath)
        If (xNode Is Nothing) Then
            Return default_value
        Else
            Return xNode.InnerText
        End If
    End Function

    ''' <summary>
    ''' Process_XML.Xml.WriteNode(sNode As System.String, sParentNode As System.String, sValues As System.String)
    ''' </summary>
    ''' <param name="sNode"></param>
    ''' <param name="sParentNode"></param>
    ''' <param name="sValues"></param>
    Public Sub WriteNode(sNode As String, sParentNode As String, sValues As String)
        Dim xNode As System.Xml.XmlNode
        Dim xPath As String = ""
        Dim xRoot As System.Xml.XmlElement
        If sParentNode <> "" Then
            xPath = _separ + sParentNode + _separ + sNode
        Else
            xPath = _separ + sNode
        End If

        xNode = pXML.SelectSingleNode(xPath)
        If xNode Is Nothing Then
            xRoot = pXML.DocumentElement
            If sParentNode <> "" Then '//neu co node cha
                xNode = xRoot.Item(sParentNode)

                If (xNode Is Nothing) Then
                    xNode = pXML.CreateNode(System.Xml.XmlNodeType.Element, sParentNode, "")
                    xRoot.AppendChild(xNode)
                End If

                xRoot = xRoot.Item(sParentNode)
            End If

            xNode = pXML.CreateNode(System.Xml.XmlNodeType.Element, sNode, "")
            xRoot.AppendChild(xNode)
            xNode.InnerText = sValues
            pXML.Save(Me.xPath)
        Else
            xNode.InnerText = sValues
            pXML.Save(Me.xPath)
        End If
    End Sub
End Class

Public Module Vars

    Public Const RSA_PKCS1v15_Header_Lenght As Integer = 11
    Public Enum Secure_Socket_Mode
        Notuse = 0
        Senddeviceinfomation = 1
        SendEcryptInfomation = 2
        EncryptData = 3
    End Enum

    Public Function SecureSocketString(ByVal securesocket As Secure_Socket_Mode) As String
        Select Case securesocket
            Case Secure_Socket_Mode.Notuse
                Return "Notuse"
            Case Secure_Socket_Mode.Senddeviceinfomation
                Return "Send Device Infomation"
            Case Secure_Socket_Mode.SendEcryptInfomation
                Return "Send Ecrypt Infomation"
            Case Secure_Socket_Mode.EncryptData
                Return "Encrypt Data"
            Case Else
                Return "Open Socket"
        End Select
    End Function

    Private Function __RSAEncrypt(ByVal csp As Security.Cryptography.RSACryptoServiceProvider,
                                  ByVal content As Byte()) As Byte()
        If csp IsNot Nothing Then
            Return csp.Encrypt(content, False)
        End If

        Return Nothing
    End Function

    Public Function Encrypt_Full(ByVal publickey As Security.Cryptography.RSACryptoServiceProvider,
                                  ByVal byteArr As Byte()) As Byte()
        If publickey IsNot Nothing Then
            Dim length = byteArr.Length
            Dim segIndex As Integer = 0
            Dim multipleIndex As Integer = 0
            Dim seglen As Integer

            Dim output As Collections.Generic.List(Of Byte())
            output = New Collections.Generic.List(Of Byte())

            Dim maxSegLen As Integer = ((publickey.KeySize / 8) - RSA_PKCS1v15_Header_Lenght)
            While length > 0
                If length > maxSegLen Then
                    seglen = maxSegLen
                Else
                    seglen = length
                End If

                Dim data = New Byte(seglen - 1) {}
                Array.Copy(byteArr, segIndex, data, 0, seglen)
                Dim EncData = __RSAEncrypt(publickey, data)
                output.Add(EncData)

                length -= maxSegLen
                segIndex += maxSegLen
            End While

            Dim total_length As Integer = 0
            For Each _bytes As Byte() In output
                total_length += _bytes.Length
            Next
            If total_length > 0 Then
                Dim tmp = New Byte(total_length - 1) {}
                segIndex = 0
                For Each _bytes As Byte() In output
                    Array.Copy(_bytes, 0, tmp, segIndex, _bytes.Length)
                    segIndex += _bytes.Length
                Next
                Return tmp
            End If
        End If
        Return Nothing
    End Function

    Public Function Decrypt(ByVal privatekey As Security.Cryptography.RSACryptoServiceProvider,
                            ByVal byteArr As Byte()) As Byte()
        Try
            If privatekey IsNot Nothing Then
                Dim seglen As Integer = privatekey.KeySize / 8
                Dim length = byteArr.Length
                If length Mod seglen <> 0 Then
                    Return Nothing
                End If

                Dim index As Integer = 0
                Dim output As Collections.Generic.List(Of Byte())
                output = New Collections.Generic.List(Of Byte())

                While length >= seglen
                    Dim data = New Byte(seglen - 1) {}
                    Array.Copy(byteArr, index, data, 0, seglen)

                    Dim DecData = privatekey.Decrypt(data, False)
                    output.Add(DecData)

                    length -= seglen
                    index += seglen
                End While

                Dim total_length As Integer = 0
                For Each _bytes As Byte() In output
                    total_length += _bytes.Length
                Next
                If total_length > 0 Then
                    Dim tmp = New Byte(total_length - 1) {}
                    index = 0
                    For Each _bytes As Byte() In output
                        Array.Copy(_bytes, 0, tmp, index, _bytes.Length)
                        index += _bytes.Length
                    Next
                    Return tmp
                End If
            End If
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    Public Function Session_Gen() As String
        Dim Bytes(3) As Byte
        Using rng As New Security.Cryptography.RNGCryptoServiceProvider
            rng.GetBytes(Bytes)
        End Using
        Dim session As String = ""
        Dim hexByte As String
        For i = 0 To Bytes.Length - 1
            hexByte = Hex(Bytes(i))
            If hexByte.Length < 2 Then
                hexByte = 0 & hexByte
            End If
            session = session & hexByte
        Next
        Return session
    End Function
End Module
