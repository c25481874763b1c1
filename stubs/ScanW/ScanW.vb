' Stand-in for the card scanner SDK (namespaces NetScanW, NetScanWex and NetBizCOM) and its
' device, which this machine lacks. It holds only the members that Device and Main call.
'
' The card that lies in the scanner is a folder named by the environment variable
' BRASAVIO_CARD_DIR, laid out by a person or a test:
'   card.txt  the card's fields, one Name=Value line each;
'   card.jpg  the image of the card;
'   face.jpg  the face image (driver licences).
' A card.txt with a State line is a driver licence, read through IdData (keys NameFirst,
' NameMiddle, NameLast, License, DateOfBirth, Address, City, State, Zip). A card.txt without
' one is a business card, read through CBiz by field number (lines such as 5=John).
' Scanning takes the card out: the three files are read and removed, so a second scan without
' a new card fails as a scanner without paper does.
' Licence: no key is valid here. InitLibrary and InitBizLibrary always answer -20, the
' invalid-licence code.

Namespace NetScanW

    ''' <summary>
    ''' The card last scanned, shared by the SDK objects as the device's memory is.
    ''' </summary>
    Friend Module ScannedCard
        Public Const InvalidLicense As Integer = -20
        Public Const NoCard As Integer = -200
        Public Fields As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Public Face As Byte()

        Public Function CardDir() As String
            Return Environment.GetEnvironmentVariable("BRASAVIO_CARD_DIR")
        End Function

        Public Function Field(ByVal name As String) As String
            Dim value As String = ""
            If Fields.TryGetValue(name, value) Then Return value
            Return ""
        End Function

        ''' <summary>
        ''' Reads the card in the folder, writes its image to path and takes it out.
        ''' </summary>
        Public Function TakeCard(ByVal path As String) As Integer
            Dim dir As String = CardDir()
            If String.IsNullOrEmpty(dir) OrElse Not File.Exists(IO.Path.Combine(dir, "card.txt")) Then Return NoCard
            Fields.Clear()
            For Each line As String In File.ReadAllLines(IO.Path.Combine(dir, "card.txt"))
                Dim i As Integer = line.IndexOf("="c)
                If i > 0 Then Fields(line.Substring(0, i).Trim) = line.Substring(i + 1).Trim
            Next
            Dim image As String = IO.Path.Combine(dir, "card.jpg")
            If File.Exists(image) Then File.Copy(image, path, True)
            Dim facePath As String = IO.Path.Combine(dir, "face.jpg")
            Face = If(File.Exists(facePath), File.ReadAllBytes(facePath), Nothing)
            For Each name As String In {"card.txt", "card.jpg", "face.jpg"}
                File.Delete(IO.Path.Combine(dir, name))
            Next
            Return 0
        End Function
    End Module

    Public Class SLibEx
        Public Property ScanHeight As Integer
        Public Property ScanWidth As Integer
        Public Property Resolution As Integer

        Public Function InitLibrary(ByVal license As String) As Integer
            Return InvalidLicense
        End Function

        ''' <summary>1 while the card folder is set.</summary>
        Public ReadOnly Property IsScannerValid As Integer
            Get
                Return If(String.IsNullOrEmpty(CardDir()), 0, 1)
            End Get
        End Property

        Public ReadOnly Property IsNeedCalibration As Integer
            Get
                Return 0
            End Get
        End Property

        ''' <summary>1 when a card lies in the scanner.</summary>
        Public ReadOnly Property CardWaiting As Integer
            Get
                Dim dir As String = CardDir()
                Return If(Not String.IsNullOrEmpty(dir) AndAlso File.Exists(Path.Combine(dir, "card.txt")), 1, 0)
            End Get
        End Property

        Public Function ScanToFileEx(ByVal path As String) As Integer
            Return TakeCard(path)
        End Function
    End Class

    Public Class CImage
        Public Function InitLibrary(ByVal license As String) As Integer
            Return InvalidLicense
        End Function

        Public Function RotateImage(ByVal source As String, ByVal angle As Integer, ByVal flag As Integer, ByVal target As String) As Integer
            Return 0
        End Function
    End Class

    Public Class IdData
        Public Function InitLibrary(ByVal license As String) As Integer
            Return InvalidLicense
        End Function

        ''' <summary>
        ''' The state's number for a driver licence; a negative code for a card without a state.
        ''' </summary>
        Public Function AutoDetectState(ByVal path As String) As Integer
            Dim state As String = Field("State")
            If state.Length = 0 Then Return -7
            Dim codes As String() = ("AL AK AZ AR CA CO CT DE DC FL GA HI ID IL IN IA KS KY LA ME MD MA MI MN MS MO " &
                                     "MT NE NV NH NJ NM NY NC ND OH OK OR PA RI SC SD TN TX UT VT VA WA WV WI WY").Split(" "c)
            Return Array.IndexOf(codes, state.ToUpperInvariant()) + 1
        End Function

        Public Function ProcState(ByVal path As String, ByVal state As Integer) As Integer
            Return If(Field("State").Length > 0, 0, -7)
        End Function

        Public Function RefreshData() As Integer
            Return 0
        End Function

        Public ReadOnly Property NameFirst As String
            Get
                Return Field("NameFirst")
            End Get
        End Property

        Public ReadOnly Property NameMiddle As String
            Get
                Return Field("NameMiddle")
            End Get
        End Property

        Public ReadOnly Property NameLast As String
            Get
                Return Field("NameLast")
            End Get
        End Property

        Public ReadOnly Property license As String
            Get
                Return Field("License")
            End Get
        End Property

        Public ReadOnly Property DateOfBirth As String
            Get
                Return Field("DateOfBirth")
            End Get
        End Property

        Public ReadOnly Property Address As String
            Get
                Return Field("Address")
            End Get
        End Property

        Public ReadOnly Property City As String
            Get
                Return Field("City")
            End Get
        End Property

        Public ReadOnly Property State As String
            Get
                Return Field("State")
            End Get
        End Property

        Public ReadOnly Property Zip As String
            Get
                Return Field("Zip")
            End Get
        End Property

        ''' <summary>Writes the face image of the card to facePath.</summary>
        Public Function GetFaceImage(ByVal scanPath As String, ByVal facePath As String, ByVal state As Integer) As Integer
            If Face Is Nothing Then Return -9
            File.WriteAllBytes(facePath, Face)
            Return 0
        End Function
    End Class

End Namespace

Namespace NetScanWex

    Public Class SLibEx
        Public Sub SetCurrentScannerIndex(ByVal index As Integer)
        End Sub

        Public Sub CalibrateScannerEx()
        End Sub

        Public Sub UnInit()
        End Sub
    End Class

    Public Class IdData
        Public Function RegionSetDetectionSequence(ByVal r1 As Integer, ByVal r2 As Integer, ByVal r3 As Integer, ByVal r4 As Integer, ByVal r5 As Integer, ByVal r6 As Integer, ByVal r7 As Integer) As Integer
            Return 0
        End Function
    End Class

End Namespace

Namespace NetBizCOM

    Public Class CBiz
        Public Function InitBizLibrary(ByVal license As String) As Integer
            Return NetScanW.ScannedCard.InvalidLicense
        End Function

        Public Sub UnInitBizLibrary()
        End Sub

        Public Function ProcessBizCard(ByVal path As String) As Integer
            Return If(NetScanW.ScannedCard.Fields.Count > 0, 0, -5)
        End Function

        ''' <summary>Gives the business card's field by its number (5 first name, 7 last name, ...).</summary>
        Public Function GetBizData(ByVal field As Integer, ByVal index As Integer, ByRef value As String, ByRef merged As String) As Integer
            value = NetScanW.ScannedCard.Field(field.ToString)
            Return 0
        End Function
    End Class

End Namespace
