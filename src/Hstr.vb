''' <summary>
''' Holds pieces of parsed HTML. Hdata is a run of text starting at offset FI. Hdiv is an element
''' split into its opening text (hard), inner text and closing text, and can read its tag name and
''' one quoted attribute from hard. Hstr is a flat record of text, tag name, class, id and one other
''' attribute, written to bytes and read back through publicFunction.bytessToBytes and
''' bytesToBytess. Each BI is an inclusive end offset computed from FI and the lengths, and its
''' setter discards the value.
''' </summary>
Public Class Hdata
    Public str As String
    Public FI As Integer
    ''' <summary>
    ''' Example: FI = 10 and str = "abc" give BI = 12; an empty str gives FI - 1.
    ''' </summary>
    Property BI() As Integer
        Get
            Return FI + str.Length - 1
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    Public Sub New(ByVal FI As Integer, ByVal str As String)
        Me.str = str
        Me.FI = FI
    End Sub

    Sub Dispose()
        str = Nothing
        FI = 0
    End Sub
End Class
Public Class Hdiv
    Public name As String
    Public FI As Integer
    Property BI() As Integer
        Get
            ' Example: FI = 0, hard "<p>", str "hi" and tail "</p>" give 3 + 2 + 4 - 1 = 8.
            Return FI + hard.Length + str.Length + tail.Length - 1
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    Public hard As String
    Public str As String
    Public tail As String

    Sub Dispose()
        name = Nothing
        FI = 0
        hard = Nothing
        str = Nothing
        tail = Nothing
    End Sub

    Sub New(ByVal name As String, ByVal FI As Integer, ByVal hard As String, ByVal str As String, ByVal tail As String)
        Me.name = name
        Me.FI = FI
        Me.hard = hard
        Me.str = str
        Me.tail = tail
    End Sub

    ''' <summary>
    ''' Returns the quoted value of attr in hard, or "" if the name is absent or its value is not
    ''' quoted. Characters build a word that whitespace or '&gt;' clears unless it already equals
    ''' attr, and an '=' after a matching word starts the value scan. For &lt;a href="x.htm"&gt;,
    ''' "&lt;a" is cleared at the space, "href" meets '=', the first '"' opens the value and the
    ''' next one returns "x.htm".
    ''' </summary>
    Public Function getDivAttr(ByVal attr As String) As String
        Dim i As Integer
        Dim mystr As String, quote As String, attrend As Integer
        For i = 0 To hard.Length - 1
            Select Case hard(i)
                Case " "c, ">"c, ControlChars.Cr, ControlChars.Lf, ControlChars.Tab
                    If Trim(mystr) <> attr Then
                        mystr = ""
                    End If
                Case "="c
                    If Trim(mystr) = attr Then
                        attrend = i
                        mystr = ""
                        GoTo attrFound
                    End If
                Case Else
                    mystr = mystr & hard(i)
            End Select
        Next
        Return ""

attrFound:
        For i = attrend + 1 To hard.Length - 1
            Select Case hard(i)
                ' Either quote character may open the value, but only the same character closes
                ' it.
                Case Chr(34), Chr(39)
                    If quote = "" Then
                        quote = hard(i)
                    Else
                        If hard(i) = quote Then
                            Return Trim(mystr)
                        End If
                    End If
                Case Else
                    mystr = mystr & hard(i)
            End Select
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Starts at index 1 to pass the '&lt;'. "&lt;div class=..." gives "div", and hard with no
    ''' space or '&gt;' after the name gives "".
    ''' </summary>
    Public Function getDivName() As String
        Dim i As Integer
        Dim mystr As String
        For i = 1 To hard.Length - 1
            Select Case hard(i)
                Case " "c, ">"c
                    Return mystr
                Case Else
                    mystr = mystr & hard(i)
            End Select
        Next
        Return ""
    End Function
End Class
Public Class Hstr
    Public str As String
    Public divName As String
    Public className As String
    Public idName As String
    Public otherAttr As String
    Public parent As Hdiv
    Public layerID As Integer
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Expects bytesToBytess to yield at least five parts in toBytes order. A part that is the
    ''' single byte 0 leaves its field Nothing, so an empty string saved by toBytes comes back as
    ''' Nothing.
    ''' </summary>
    Public Sub New(ByVal data As Byte())
        Dim bytes As Byte()() = publicFunction.bytesToBytess(data)
        If bytes(0).Length = 1 And bytes(0)(0) = 0 Then

        Else
            str = System.Text.Encoding.UTF8.GetString(bytes(0))
        End If
        If bytes(1).Length = 1 And bytes(1)(0) = 0 Then

        Else
            divName = System.Text.Encoding.UTF8.GetString(bytes(1))
        End If
        If bytes(2).Length = 1 And bytes(2)(0) = 0 Then

        Else
            className = System.Text.Encoding.UTF8.GetString(bytes(2))
        End If
        If bytes(3).Length = 1 And bytes(3)(0) = 0 Then

        Else
            idName = System.Text.Encoding.UTF8.GetString(bytes(3))
        End If
        If bytes(4).Length = 1 And bytes(4)(0) = 0 Then

        Else
            otherAttr = System.Text.Encoding.UTF8.GetString(bytes(4))
        End If
    End Sub
    ''' <summary>
    ''' Only the five string fields are written, and parent and layerID are left out. Nothing and ""
    ''' are both written as the single byte 0.
    ''' </summary>
    Public Function toBytes() As Byte()
        Dim bytes(4)() As Byte
        If str Is Nothing Or str = "" Then
            bytes(0) = New Byte() {0}
        Else
            bytes(0) = System.Text.Encoding.UTF8.GetBytes(str)
        End If
        If divName Is Nothing Or divName = "" Then
            bytes(1) = New Byte() {0}
        Else
            bytes(1) = System.Text.Encoding.UTF8.GetBytes(divName)
        End If
        If className Is Nothing Or className = "" Then
            bytes(2) = New Byte() {0}
        Else
            bytes(2) = System.Text.Encoding.UTF8.GetBytes(className)
        End If
        If idName Is Nothing Or idName = "" Then
            bytes(3) = New Byte() {0}
        Else
            bytes(3) = System.Text.Encoding.UTF8.GetBytes(idName)
        End If
        If otherAttr Is Nothing Or otherAttr = "" Then
            bytes(4) = New Byte() {0}
        Else
            bytes(4) = System.Text.Encoding.UTF8.GetBytes(otherAttr)
        End If
        Return publicFunction.bytessToBytes(bytes)
    End Function
    Public Sub Dispose()
        str = Nothing
        divName = Nothing
        className = Nothing
        idName = Nothing
        otherAttr = Nothing
    End Sub
End Class
