' Builds random passwords from letter, digit and special lists filled by the constructor. Every
' choice goes through GetRandomNumber, which reads a shared cryptographic generator under a lock
' and redraws biased samples. A password is an upper-case letter, a lower-case letter, then 7 to
' 14 characters, each a digit or a special with equal chance.
Imports System
Imports System.Security.Cryptography

Public Class PasswordManager

  Private Const CAP_A As Integer = 65
  Private Const SMALL_a As Integer = 97
  Private Shared ReadOnly m_Generator As RandomNumberGenerator = RandomNumberGenerator.Create()
  ''' <summary>
  ''' Indexes 0 to 25 hold A to Z and 26 to 51 hold a to z; GetNewPasword relies on that split.
  ''' </summary>
  Dim m_Alpha As ArrayList = New ArrayList
  Dim m_Digits As ArrayList = New ArrayList
  Dim m_Specials As ArrayList = New ArrayList
  Public Sub New()
    InitializeAlpha(m_Alpha)
    InitializeDigits(m_Digits)
    InitializeSpecials(m_Specials)
  End Sub
  Public Function GetNewPasword() As String
    Dim y As Integer
    Dim x As Integer
    Dim mypassword As String
    Dim myGen As Integer
    Randomize(System.DateTime.Now.Ticks)
    ' Upper bounds are exclusive, so this gives 7 to 14 and a total length of 9 to 16.
    myGen = GetRandomNumber(7, 15)
    mypassword = CType(m_Alpha.Item(GetRandomNumber(0, 25)), String)
    mypassword = mypassword & m_Alpha.Item(GetRandomNumber(26, 51))

    For x = 0 To myGen - 1
      y = GetRandomNumber(0, 10)

      If y < 5 Then
        mypassword = mypassword & m_Digits.Item(GetRandomNumber(0, 8)).ToString()
      Else
        mypassword = mypassword & m_Specials.Item(GetRandomNumber(0, m_Specials.Count - 1)).ToString()
      End If

    Next

    Return mypassword
  End Function

  ' Returns a cryptographically strong random number from minValue up to but not including maxValue.
  Private Shared Function GetRandomNumber(ByVal minValue As Integer, ByVal maxValue As Integer) As Integer
    ' Equal or reversed bounds return minValue.
    If maxValue <= minValue Then
      Return minValue
    End If
    ' Longs keep the difference from overflowing, e.g. Integer.MinValue to Integer.MaxValue.
    Dim range As UInteger = CUInt(CLng(maxValue) - CLng(minValue))
    ' Limit is the largest multiple of range not above MaxValue, so redrawing samples at or above
    ' it makes every residue equally likely. For range 8, MaxValue mod 8 is 7 and the top 8 values
    ' are redrawn.
    Dim limit As UInteger = UInteger.MaxValue - (UInteger.MaxValue Mod range)
    Dim bytes(3) As Byte
    Dim sample As UInteger
    Do
      SyncLock m_Generator
        m_Generator.GetBytes(bytes)
      End SyncLock
      sample = BitConverter.ToUInt32(bytes, 0)
    Loop While sample >= limit
    Return CInt(CLng(minValue) + CLng(sample Mod range))
  End Function

  Private Sub InitializeAlpha(ByRef Alpha As ArrayList)
    Dim i As Integer
    'Letters A through Z have ASCII values 65 through 90.
    For i = CAP_A To 90
      Alpha.Add(Chr(i))
    Next i
    'Letters a through z have ASCII values 97 through 122.
    For i = SMALL_a To 122
      Alpha.Add(Chr(i))
    Next i
  End Sub

  Private Sub InitializeDigits(ByRef Digits As ArrayList)
    Dim i As Integer
    For i = 0 To 9
      Digits.Add(i.ToString)
    Next i
  End Sub

  Private Sub InitializeSpecials(ByRef Specials As ArrayList)
    Specials.Add("@")
    Specials.Add("$")
    Specials.Add("%")
    Specials.Add("_")
    Specials.Add("+")
    Specials.Add("-")
    Specials.Add("=")
    Specials.Add(":")
    Specials.Add("?")
    Specials.Add(",")
    Specials.Add(".")
  End Sub
End Class
