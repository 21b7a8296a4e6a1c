Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Cifratura reversibile delle password che l'ini tiene cifrate (FTPPWDCRYPT...): AES con una chiave
''' del programma e un vettore casuale davanti ai dati; il risultato è una riga Base64, che l'ini
''' può contenere. Il testo vuoto resta vuoto.
''' </summary>
Public Class spEncrypt
    Private Const sChiave As String = "valvaNor.spEncrypt"
    Private Shared ReadOnly vSale As Byte() = Encoding.ASCII.GetBytes("CalteVia.ini")

    Public Function encryptString(ByVal sTesto As String) As String
        If sTesto = "" Then Return ""
        Using oAes As Aes = CreaAes()
            oAes.GenerateIV()
            Dim vDati As Byte() = Encoding.UTF8.GetBytes(sTesto)
            Using oCifra As ICryptoTransform = oAes.CreateEncryptor()
                Return Convert.ToBase64String(oAes.IV.Concat(oCifra.TransformFinalBlock(vDati, 0, vDati.Length)).ToArray())
            End Using
        End Using
    End Function

    Public Function decryptString(ByVal sCifrato As String) As String
        If sCifrato = "" Then Return ""
        Dim vDati As Byte() = Convert.FromBase64String(sCifrato)
        Using oAes As Aes = CreaAes()
            oAes.IV = vDati.Take(16).ToArray()
            Using oDecifra As ICryptoTransform = oAes.CreateDecryptor()
                Return Encoding.UTF8.GetString(oDecifra.TransformFinalBlock(vDati, 16, vDati.Length - 16))
            End Using
        End Using
    End Function

    Private Shared Function CreaAes() As Aes
        Dim oAes As Aes = Aes.Create()
        Using oDeriva As New Rfc2898DeriveBytes(sChiave, vSale, 1000)
            oAes.Key = oDeriva.GetBytes(32)
        End Using
        Return oAes
    End Function
End Class
