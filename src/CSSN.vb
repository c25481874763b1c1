Module CSSN

#Region "SDK License Key"
    ''' <summary>
    ''' Returns the fixed license string for the scanner SDK.
    ''' </summary>
    Public Function GetSDKLicense() As String
        GetSDKLicense = "YOUR_SDK_LICENSE_KEY"
    End Function
#End Region

#Region "Error Helpers"

    ''' <summary>
    ''' Maps a scanner library return code to itself when it is one of the listed codes (-1 to -14,
    ''' -20 to -22 and -200) and to 0 for anything else, including zero and positive success values.
    ''' It has no side effects: nothing is shown, logged or thrown.
    ''' </summary>
    Public Function ScannerError(ByVal value As Integer) As Integer
        ScannerError = 0
        ' Each case returns at once. The cases hold distinct values, so their order does not
        ' matter.
        Select Case (value)
            Case -20 'CSSN_LIBERR_INVALID_LICENSE
                ScannerError = value
                Exit Function
            Case -21 ' E_LIC_FALSE                              ' the license string is not written in the file
                ScannerError = value
                Exit Function
            Case -22 ' E_MODULE_FALSE                           ' other modules are not activated
                ScannerError = value
                Exit Function
            Case -1 'CSSN_LIBERR_SCANNER_OFFLINE                ' USB is not connected
                ScannerError = value
                Exit Function
            Case -2 'CSSN_LIBERR_COMMAND_ERR                    ' Command transfer err
                ScannerError = value
                Exit Function
            Case -3 'CSSN_LIBERR_REPLY_ERROR                    ' Data transfer err
                ScannerError = value
                Exit Function
            Case -4 'CSSN_LIBERR_INVALID_PARA                   ' Parameter err
                ScannerError = value
                Exit Function
            Case -5 'CSSN_LIBERR_INVALID_OP                     ' Calling sequence is wrong
                ScannerError = value
                Exit Function
            Case -6 'CSSN_LIBERR_USER_CANCEL_OP                 ' The camera frame is canceled by user
                ScannerError = value
                Exit Function
            Case -7 'CSSN_LIBERR_REQUIRE_CALIBRATION            ' camera frame calibration is required
                ScannerError = value
                Exit Function
            Case -8 'CSSN_LIBERR_CALIBRATION_FAIL               ' camera frame calibration fail
                ScannerError = value
                Exit Function
            Case -9 'CSSN_LIBERR_EXCEED_WIDTH_OR_HEIGHT         ' Scan area is beyond the maximum scan window
                ScannerError = value
                Exit Function
            Case -10 'CSSN_LIBERR_MISSING_FIRMWARE_DOWNLOAD_FILE  ' firmware file is missed
                ScannerError = value
                Exit Function
            Case -11 'CSSN_LIBERR_MISSING_HARDWARE_DATA_FILE       ' configuration data file for g-sensor is missed
                ScannerError = value
                Exit Function
            Case -12 'CSSN_LIBERR_FIRMWARE_DOWNLOAD_FAIL         ' firmware download fail
                ScannerError = value
                Exit Function
            Case -13 'CSSN_LIBERR_FIRMWARE_TIMEOUT               ' loading firmware timeout
                ScannerError = value
                Exit Function
            Case -14 'CSSN_LIBERR_WRONG_SCANMODE
                ScannerError = value
                Exit Function 'Wrong scan mode
            Case -200
                ScannerError = value
                Exit Function
            Case Else
        End Select
    End Function

    ''' <summary>
    ''' Same filtering for ID library codes. -2 to -23 come back unchanged, while -1 and every other
    ''' value give 0. The result is a boxed Integer typed as Object, so callers comparing it need a
    ''' conversion.
    ''' </summary>
    Public Function IdError(ByVal value As Integer) As Object
        IdError = 0
        Select Case (value)
            ' The same number can mean different things in different libraries. For example, -2 is
            ' a command error here but "not initialized" for the ID library. Pass each code to the
            ' helper for the library that returned it.
            Case -2 'CSSN_LIBERR_NOT_INIT                        ' call InitLibrary first
                IdError = value
                Exit Function
            Case -3 'CSSN_LIBERR_ALREADY_INIT                    ' CCaptureIDWeX is initialized
                IdError = value
                Exit Function
            Case -4 'CSSN_LIBERR_BLACKENED_IMAGE                 ' 2Dbarcode fail in blackened image
                IdError = value
                Exit Function
            Case -5 'CSSN_LIBERR_INVALID_PARA
                IdError = value
                Exit Function    '3rd barcode is invalid
            Case -6 'CSSN_LIBERR_FAIL_DECOMPRESSION_2DBARCODE     ' 2Dbarcode decompression fail
                IdError = value
                Exit Function
            Case -7 'CSSN_LIBERR_DL_UNKNOWN_STATE
                IdError = value
                Exit Function    'Fail to detect driver license state
            Case -8 'CSSN_LIBERR_WRONG_STATE_ACCORDING_TO_CODE    ' Wrong state by 2Dbarcode data
                IdError = value
                Exit Function
            Case -9 'CSSN_LIBERR_FAIL_GET_IMAGE                   ' Fail to get Image
                IdError = value
                Exit Function
            Case -10 'CSSN_LIBERR_DO_NOT_USE_2DBARCODE            ' 2Dbarcode preset not to use
                IdError = value
                Exit Function
            Case -11 'CSSN_LIBERR_DO_NOT_USE_3RDBARCODE           ' 3rd barcode preset not to use
                IdError = value
                Exit Function
            Case -12 'CSSN_LIBERR_NOT_SET_DL_FINE_PATTERN_ON_ROI  ' DL fine spots of the state not registered on ROI.DT file
                IdError = value
                Exit Function
            Case -13 'CSSN_LIBERR_3RDBARCODE_DETECT_FAIL          ' 3rd barcode is not detected
                IdError = value
                Exit Function
            Case -14 'CSSN_LIBERR_UNMATCH_2DBARCODE_3RDBARCODE    ' Mismatch between 2Dbarcode and 3rd barcode
                IdError = value
                Exit Function
            Case -15 'CSSN_LIBERR_UNMATCH_2DBARCODE_IAI
                IdError = value
                Exit Function    'Mismatch between 2Dbarcode and IAI result
            Case -16 'CSSN_LIBERR_2D_DETECT_FAIL_ACTIVATED_IAI
                IdError = value
                Exit Function    '2Dbarcode is not detected
            Case -17 'CSSN_LIBERR_UNMATCH_3RDBARCODE_2DBARCODE
                IdError = value
                Exit Function    'Mismatch between 3rd barcode and 2Dbarcode
            Case -18 'CSSN_LIBERR_UNMATCH_3RDBARCODE_IAI
                IdError = value
                Exit Function    'Mismatch between 3rd barcode and IAI result
            Case -19 'CSSN_LIBERR_IAI_FACE_NOT_DETECT
                IdError = value
                Exit Function    'Face image is not detected by IAI
            Case -20 'CSSN_LIBERR_PDF417_BARCODE_DATA_NOT_FOUND   ' PDF417 barcode data not found
                IdError = value
                Exit Function
            Case -21 'CSSN_LIBERR_BMP_BARCODE_DATA_NOT_FOUND      ' BM barcode data not found
                IdError = value
                Exit Function
            Case -22 'CSSN_LIBERR_DM_BARCODE_DATA_NOT_FOUND       ' DataMatrix barcode data not found
                IdError = value
                Exit Function
            Case -23 'CSSN_LIBERR_UNKNOWN_STATE
                IdError = value
                Exit Function    'ID state is unknown by Rule file or CSV file
            Case Else
        End Select
    End Function

    ''' <summary>
    ''' Same filtering for image library codes. -100 to -108 and -130 to -132 come back unchanged.
    ''' The gap -109 to -129 and all other values give 0.
    ''' </summary>
    Public Function ImageError(ByVal value As Integer) As Integer
        ImageError = 0
        Select Case (value)
            Case -100 'CSSN_LIBERR_IMAGE_LOAD_FAIL   ' Image load fail
                ImageError = value
                Exit Function
            Case -101 'CSSN_LIBERR_IMAGE_SAVE_FAIL   ' Image save fail
                ImageError = value
                Exit Function
            Case -102 'CSSN_LIBERR_OUT_OF_MEMORY     ' Memory is not enough to process
                ImageError = value
                Exit Function
            Case -103 'CSSN_LIBERR_NULL_POINTER      ' Null pointer Access
                ImageError = value
                Exit Function
            Case -104 'CSSN_LIBERR_INVALID_PARAMETER 'invalid parameter
                ImageError = value
                Exit Function
            Case -105 'CSSN_LIBERR_ANGLE_OUT_OF_RANGE 'Rotation angle is out of range
                ImageError = value
                Exit Function
            Case -106 'CSSN_LIBERR_DATA_COPY_FAIL    'image Data copy fail
                ImageError = value
                Exit Function
            Case -107 'CSSN_LIBERR_INVALID_FILE_FORMAT 'Invalid image format
                ImageError = value
                Exit Function
            Case -108 'CSSN_LIBERR_INVALID_ROTATION   'Not appropriate Image rotation
                ImageError = value
                Exit Function
            Case -130 'CSSN_LIBERR_IMAGE_CONVERT_FAIL ' image convert fail
                ImageError = value
                Exit Function
            Case -131 'CSSN_LIBERR_INVALID_IMAGE_CTRL 'invalid image output control
                ImageError = value
                Exit Function
            Case -132 'CSSN_LIBERR_IMAGE_ROTATE_FAIL
                ImageError = value
                Exit Function    'the image rotation fail
            Case Else
        End Select
    End Function


    ''' <summary>
    ''' Same filtering for activation codes. -1 to -5, -11 and -12 come back unchanged. -6 to -10
    ''' and all other values give 0.
    ''' </summary>
    Public Function ActivationError(ByVal value As Integer) As Integer
        ActivationError = 0
        Select Case (value)
            Case -1  ' E_ACT_RESEND_CODE                    ' transfer code to number (out of fax) and request activation
                ActivationError = value
                Exit Function
            Case -2  ' E_ACT_WRONG_CODE                     ' invalid activation code, transfer code to number (out of fax) and request activation
                ActivationError = value
                Exit Function
            Case -3  ' E_ACT_INVALID_PARA                   ' invalid parameter
                ActivationError = value
                Exit Function
            Case -4  ' E_ACT_COMM_ERR                       ' fail to communicate server
                ActivationError = value
                Exit Function
            Case -5  ' E_ACT_INVALID_DEVICE_GROUPID         ' invalid device group id
                ActivationError = value
                Exit Function
            Case -11  ' E_ACT_OUT_OF_OPTION  ' License out of Options
                ActivationError = value
                Exit Function
            Case -12  ' E_ACT_SDK_MISMATCH ' License Mismatch Options - Trial SDK
                ActivationError = value
                Exit Function
            Case Else
        End Select
    End Function

    ''' <summary>
    ''' Same filtering for business-card library codes. -1 to -8 and -10 come back unchanged. -9 and
    ''' all other values give 0.
    ''' </summary>
    Public Function BizError(ByVal value As Integer) As Integer
        BizError = 0
        Select Case (value)
            Case -1  ' E_LIBERR_NOT_INIT  ' Binbar lib is not initialized
                BizError = value
                Exit Function
            Case -2  ' E_LIBERR_ALREADY_INIT
                BizError = value
                Exit Function
            Case -3  ' E_LIBERR_FAIL_COMPRESSION_IMAGE   ' fail compression image
                BizError = value
                Exit Function
            Case -4  ' E_LIBERR_INVALID_BARCODE_TYPE     ' invalid barcode type
                BizError = value
                Exit Function
            Case -5  ' E_LIBERR_INVALID_FLIE_FORMAT      ' invalid file format
                BizError = value
                Exit Function
            Case -6  ' E_LIBERR_NO_BARCODE_FOUND         ' no barcode found
                BizError = value
                Exit Function
            Case -7  ' E_LIBERR_BARCODE_DECOMPRESS_FAIL  ' barcode decompress fail
                BizError = value
                Exit Function
            Case -8  ' E_LIBERR_BARCODE_UNKNOWN_DATA     ' unknown data format in barcode
                BizError = value
                Exit Function
            Case -10  ' E_LIBERR_INVALID_LICENSE         ' invalid license
                BizError = value
                Exit Function
            Case Else
        End Select
    End Function

#End Region

End Module
