''' <summary>
''' Holds one member record as a flat set of auto-implemented properties with no logic of its own,
''' so each value is stored and returned exactly as assigned, with no validation or conversion.
''' </summary>
Public Class Profile


#Region "Properties"
    Public Property MemberId As String
    Public Property AuxId As String
    ''' <summary>
    ''' Dates are kept as strings, so no format or range is checked, and any parsing or comparison
    ''' must happen where the value is read.
    ''' </summary>
    Public Property DateOfBirth As String
    Public Property EnrollDate As String
    Public Property LNAME As String
    Public Property MInitial As String
    Public Property Gender As String
    Public Property FNAME As String
    Public Property MEMBERAUTH As String
    Public Property Address1 As String
    Public Property Address2 As String
    Public Property City As String
    Public Property State As String
    ''' <summary>
    ''' As a string, a value such as "02134" keeps its leading zero.
    ''' </summary>
    Public Property Zip As String
    Public Property HPhone As String
    Public Property APhone As String
    Public Property WPhone As String
    Public Property WPhoneExt As String
    Public Property Emergency As String
    Public Property Classification As String
    Public Property Email As String
    Public Property Company As String
    Public Property Notes As String
    Public Property ExpDate As String
    Public Property License As String
    Public Property SSN As String
    Public Property CarMake As String
    Public Property CarModel As String
    Public Property CarYear As String
    Public Property CarColor As String
    Public Property CarPlate As String
    Public Property Custom1 As String
    Public Property Custom2 As String
    Public Property Box1 As String
    Public Property Box2 As String
    Public Property List1 As String
    Public Property List2 As String
    Public Property Country As String
    ''' <summary>
    ''' An unset image is Nothing rather than an empty array, so a caller must check for Nothing
    ''' before reading its length.
    ''' </summary>
    Public Property Image1 As Byte()
    Public Property Image2 As Byte()

#End Region

End Class
