' Drives ID and business card scanning through module-level SDK objects and paths shared by every
' routine, with the s_ fields carrying extracted person data from the scan to the Main form.
' DL_BZ_SCAN_ID clears the fields, scans to m_ScanPath and rotates the image, then either hands
' off to DL_EXTRACT_ID or, when ref is non-zero, only shows the scan as the back image.
' DL_EXTRACT_ID tries license data first, falls back to BZ_EXTRACT_BIZ, then fills the form and
' calls Button16_Click. Failures set Label8 to "Scanner Error" and call ResetScanner, which
' reinitialises the libraries through InitSDK; mLicense and the SDK objects must be assigned
' before InitSDK runs.
Imports System.IO
Imports System.Drawing.Imaging

Module Device
    Public mLicense As String
    Public CScanEx As NetScanWex.SLibEx
    Public m_DirPath As String
    Public m_ScanPath As String
    Public m_FacePath As String
    Public CScan As NetScanW.SLibEx
    Public ImageEx As NetScanW.CImage
    ''' <summary>
    ''' Set to 1 once extraction has filled the form, and back to 0 wherever the timer is re-enabled
    ''' after a failure or a back-side scan.
    ''' </summary>
    Public m_DLBZFlag As Integer
    Public m_DLBZSDKFlag As Integer
    Public IdData As NetScanW.IdData
    Public IdDataEx As NetScanWex.IdData
    Public CBizScan As NetBizCOM.CBiz

#Region "S-Variables"
    ''' <summary>
    ''' Person data from the latest scan, cleared by S_ClearFields before each scan; s_img1 holds
    ''' the face image and s_img2 the scanned card image, both loaded from files by GetImage.
    ''' </summary>
    Public s_ln As String = ""
    Public s_mn As String = ""
    Public s_fn As String = ""
    Public s_dob As String = ""
    Public s_addr As String = ""
    Public s_city As String = ""
    Public s_state As String = ""
    Public s_zip As String = ""
    Public s_email As String = ""
    Public s_id As String = ""
    Public s_tel As String = ""
    Public s_img1 As System.Drawing.Image = Nothing
    Public s_img2 As System.Drawing.Image = Nothing
#End Region

#Region "REGION"

    ''' <summary>
    ''' Matches the region name through StrComp against a fixed list, so "Canada" gives 1 and
    ''' "Europe" gives 3; a name not in the list gives -1.
    ''' </summary>
    Public Function GetRegionIntValue(ByVal region As String) As Integer
        Try
            If StrComp(region, "United States") = 0 Then
                GetRegionIntValue = 0
            ElseIf StrComp(region, "Australia") = 0 Then
                GetRegionIntValue = 4
            ElseIf StrComp(region, "Asia") = 0 Then
                GetRegionIntValue = 5
            ElseIf StrComp(region, "Canada") = 0 Then
                GetRegionIntValue = 1
            ElseIf StrComp(region, "America") = 0 Then
                GetRegionIntValue = 2
            ElseIf StrComp(region, "Europe") = 0 Then
                GetRegionIntValue = 3
            ElseIf StrComp(region, "Africa") = 0 Then
                GetRegionIntValue = 7
            Else
                GetRegionIntValue = -1
            End If
        Catch
            GetRegionIntValue = -1
        End Try
    End Function

    ''' <summary>
    ''' Initialises the four libraries in a fixed order with mLicense and stops at the first one
    ''' returning a negative code other than -13, which passes as success; for example CScan
    ''' returning -20 returns False before IdData is touched. Any exception, such as an SDK object
    ''' still being Nothing, also returns False.
    ''' </summary>
    Public Function InitSDK() As Boolean
        Try
            Dim lngRet As Integer
            CScanEx.SetCurrentScannerIndex(13)
            lngRet = CScan.InitLibrary(mLicense)
            If lngRet < 0 And lngRet <> -13 Then
                ScannerError(lngRet)
                Return False
            End If
            lngRet = IdData.InitLibrary(mLicense)
            If lngRet < 0 And lngRet <> -13 Then
                IdError(lngRet)
                Return False
            End If
            lngRet = CBizScan.InitBizLibrary(mLicense)
            If lngRet < 0 And lngRet <> -13 Then
                BizError(lngRet)
                Return False
            End If
            lngRet = ImageEx.InitLibrary(mLicense)
            If lngRet < 0 And lngRet <> -13 Then
                ImageError(lngRet)
                Return False
            End If

            Return True
        Catch
            Return False
        End Try
    End Function

#End Region

#Region "DL & BIZ"

    ''' <summary>
    ''' Returns Nothing for a missing file, a path containing ".ejpg" anywhere, or a load failure;
    ''' otherwise Image.FromFile keeps the file locked until the image is disposed, which is why
    ''' S_ClearFields disposes both images before the next scan writes those files again.
    ''' </summary>
    Public Function GetImage(ByVal filePath As String) As System.Drawing.Image
        Try
            If Not File.Exists(filePath) Then
                GetImage = Nothing
                Exit Function
            End If
            If filePath.Contains(".ejpg") Then
                GetImage = Nothing
                Exit Function
            Else
                GetImage = System.Drawing.Image.FromFile(filePath)
            End If
        Catch
            GetImage = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Disposing before dropping the references releases the file locks, and any control still
    ''' showing one of these images is left with a disposed image.
    ''' </summary>
    Public Sub S_ClearFields()
        s_ln = ""
        s_mn = ""
        s_fn = ""
        s_dob = ""
        s_addr = ""
        s_city = ""
        s_state = ""
        s_zip = ""
        s_email = ""
        s_id = ""
        s_tel = ""
        If s_img1 IsNot Nothing Then
            s_img1.Dispose()
        End If
        If s_img2 IsNot Nothing Then
            s_img2.Dispose()
        End If
        s_img1 = Nothing
        s_img2 = Nothing
    End Sub

    ''' <summary>
    ''' Copies only first name, last name and birth date onto the form; DL_EXTRACT_ID calls it just
    ''' before Button16_Click.
    ''' </summary>
    Public Sub S_SetMinFields(ByVal obj As Main)
        obj.txtFname.Text = s_fn
        obj.txtLname.Text = s_ln
        obj.txtDob.Text = s_dob
    End Sub

    Public Sub S_SetFields(ByVal obj As Main)
        ' Any exception is swallowed, so the form may be left partly filled.
        Try
            obj.txtFname.Text = s_fn
            ' The middle name is cut to its first character and shown only if that is a letter, so
            ' "Quincy" gives "Q" and "." gives an empty box; s_mn itself keeps the cut value.
            If s_mn.Trim.Length > 0 Then
                s_mn = s_mn.Substring(0, 1)
                If Char.IsLetter(s_mn.Chars(s_mn.Length - 1)) Then
                    obj.TextBox24.Text = s_mn
                Else
                    obj.TextBox24.Text = ""
                End If
            Else
                obj.TextBox24.Text = ""
            End If
            obj.txtLname.Text = s_ln
            obj.txtDob.Text = s_dob
            obj.TextBox3.Text = s_id
            obj.TextBox23.Text = s_tel
            obj.TextBox26.Text = s_email
            obj.TextBox8.Text = s_addr
            obj.TextBox10.Text = s_city
            obj.TextBox11.Text = s_state
            obj.TextBox12.Text = s_zip
            ' The date box always gets today's date in MM/dd/yyyy, whatever the scan held.
            obj.MaskedTextBox3.Text = DateTime.Now.ToString("MM/dd/yyyy")

            If s_img2 IsNot Nothing Then
                obj.PictureBox2.Image = s_img2
                obj.Label92.Visible = False
            Else
                obj.PictureBox2.Image = Nothing
                obj.Label92.Visible = True
            End If
            If s_img1 IsNot Nothing Then
                ' A copy, so that S_ClearFields can dispose s_img1 while the form still shows it.
                obj.imgClient2.Image = New Bitmap(s_img1)
                obj.imgClient.Visible = False
                obj.imgClient2.Visible = True
            Else
                obj.imgClient2.Image = Nothing
                obj.imgClient.Visible = True
                obj.imgClient2.Visible = False
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' A ref of 0 is a full scan that clears the track and then extracts data; any other ref only
    ''' scans and shows the image as the back side.
    ''' </summary>
    Public Sub DL_BZ_SCAN_ID(ByVal obj As Main, Optional ByVal ref As Integer = 0)
        Try
            obj.sbStatusLabel1.Text = "Scan in progress..."
            If ref = 0 Then
                obj.ClearTrack()
                obj.sbStatusLabel1.Text = "Scan in progress..."
            End If
            S_ClearFields()
            ' PictureBox2 may still show the s_img2 that S_ClearFields just disposed, so it is
            ' emptied straight after.
            obj.PictureBox2.Image = Nothing 'back
            ' The timer stays off during the scan and is re-enabled by ResetScanner, by the
            ' back-side path, or by DL_EXTRACT_ID on failure.
            obj.DL_BZ_TIMER.Enabled = False
            m_DLBZFlag = 0
            If CScan.IsScannerValid = 1 Then
                Dim lngRet As Integer
                If CScan.IsNeedCalibration = 1 Then
                    CScanEx.CalibrateScannerEx()
                End If
                CScan.ScanHeight = -1
                CScan.ScanWidth = -1
                CScan.Resolution = 300
                ' Opening and closing the file only probes it; a missing or locked file throws
                ' here and is ignored, so the scan goes ahead either way.
                Try
                    Dim fs As FileStream
                    fs = New FileStream(m_ScanPath, FileMode.Open, FileAccess.Read)
                    fs.Close()
                Catch
                End Try
                lngRet = CScan.ScanToFileEx(m_ScanPath)
                If lngRet < 0 Then
                    ScannerError(lngRet)
                    obj.Label8.Text = "Scanner Error"
                    ResetScanner()
                Else
                    lngRet = ImageEx.RotateImage("", 0, 0, m_ScanPath)
                    If lngRet < 0 Then
                        ImageError(lngRet)
                        obj.Label8.Text = "Scanner Error"
                        ResetScanner()
                    End If
                End If
                ' lngRet holds the rotation result after a successful scan, or the negative scan
                ' code otherwise, so this branch runs only when both steps succeeded.
                If lngRet >= 0 Then
                    If ref = 0 Then
                        s_img2 = GetImage(m_ScanPath)
                        BrasaVio.Common.keyFlag = 99
                        DL_EXTRACT_ID(obj)
                    Else
                        obj.Label92.Visible = False
                        ' Kept in s_img2, so that the next S_ClearFields releases the scan file.
                        s_img2 = GetImage(m_ScanPath)
                        obj.PictureBox2.Image = s_img2 'back
                        Application.DoEvents()
                        obj.Label8.Text = ""
                        obj.Label8.Visible = False
                        obj.DL_BZ_TIMER.Enabled = True
                        m_DLBZFlag = 0
                    End If
                End If
            Else
                ' A scanner that does not report as valid is treated like a failed scan and reset.
                obj.Label8.Text = "Scanner Error"
                ResetScanner()
            End If
        Catch
            obj.Label8.Text = "Scanner Error"
            ResetScanner()
        End Try
    End Sub

    Public Sub DL_EXTRACT_ID(ByVal obj As Main)
        Try
            Dim lngRet As Integer
            Dim state As Integer = -1
            ' Detection is limited to the "United States" region value 0; a failure here is only
            ' mapped, and state detection still runs.
            lngRet = IdDataEx.RegionSetDetectionSequence(GetRegionIntValue("United States"), -1, -1, -1, -1, -1, -1)
            If lngRet < 0 Then
                IdError(lngRet)
            End If
            ' A negative state means no license state was recognised, so the scan is read as a
            ' business card instead.
            state = IdData.AutoDetectState("")
            If state < 0 Then
                IdError(state)
                BZ_EXTRACT_BIZ(obj)
                ' BZ_EXTRACT_BIZ reports failure only through Label8, so this text decides between
                ' filling the form and re-arming the timer.
                If obj.Label8.Text <> "Scanner Error" Then
                    m_DLBZFlag = 1
                    S_SetMinFields(obj)
                    Application.DoEvents()
                    obj.Button16_Click(Nothing, Nothing)
                    ' VB's And evaluates both sides, so AutoAdd is called even when profileCount
                    ' is not 0; the full form is filled only when profileCount is 0 and AutoAdd
                    ' returns False.
                    If BrasaVio.Common.profileCount = 0 And BrasaVio.Common.AutoAdd() = False Then
                        S_SetFields(obj)
                    End If
                Else
                    obj.DL_BZ_TIMER.Enabled = True
                    m_DLBZFlag = 0
                End If
            Else
                lngRet = IdData.ProcState("", state)
                If lngRet < 0 Then
                    IdError(lngRet)
                    BZ_EXTRACT_BIZ(obj)
                    If obj.Label8.Text <> "Scanner Error" Then
                        m_DLBZFlag = 1
                        S_SetMinFields(obj)
                        Application.DoEvents()
                        obj.Button16_Click(Nothing, Nothing)
                        If BrasaVio.Common.profileCount = 0 And BrasaVio.Common.AutoAdd() = False Then
                            S_SetFields(obj)
                        End If
                    Else
                        obj.DL_BZ_TIMER.Enabled = True
                        m_DLBZFlag = 0
                    End If
                Else
                    lngRet = IdData.RefreshData()
                    s_fn = IdData.NameFirst
                    s_mn = IdData.NameMiddle
                    s_ln = IdData.NameLast
                    s_id = IdData.license
                    Try
                        ' A birth date that Convert.ToDateTime cannot parse leaves s_dob empty
                        ' instead of ending the extraction; for example "1990-05-17" becomes
                        ' "05/17/1990".
                        s_dob = Convert.ToDateTime(IdData.DateOfBirth).ToString("MM/dd/yyyy")
                    Catch
                        s_dob = ""
                    End Try
                    s_addr = IdData.Address
                    s_city = IdData.City
                    s_state = IdData.State
                    s_zip = IdData.Zip
                    Try
                        Dim fs As FileStream
                        fs = New FileStream(m_FacePath, FileMode.Open, FileAccess.Read)
                        fs.Close()
                    Catch
                    End Try
                    ' The face image for the detected state is written to m_FacePath from the scan
                    ' file; on failure s_img1 stays Nothing and S_SetFields shows imgClient
                    ' instead.
                    lngRet = IdData.GetFaceImage(m_ScanPath, m_FacePath, state)
                    If lngRet < 0 Then
                        IdError(lngRet)
                    Else
                        s_img1 = GetImage(m_FacePath)
                    End If

                End If
                ' This block runs whether ProcState succeeded or fell back to the business card,
                ' so after that fallback the form steps above run a second time.
                If obj.Label8.Text <> "Scanner Error" Then
                    m_DLBZFlag = 1
                    S_SetMinFields(obj)
                    Application.DoEvents()
                    obj.Button16_Click(Nothing, Nothing)
                    If BrasaVio.Common.profileCount = 0 And BrasaVio.Common.AutoAdd() = False Then
                        S_SetFields(obj)
                    End If
                Else
                    obj.DL_BZ_TIMER.Enabled = True
                    m_DLBZFlag = 0
                End If
                ' When AutoAdd returns True, Button16_Click is called once more after the call in
                ' the block above.
                If BrasaVio.Common.AutoAdd() = True Then
                    obj.Button16_Click(Nothing, Nothing)
                End If
            End If
        Catch
            ' Any exception re-arms the timer and clears the flag, keeping whatever s_ fields were
            ' already set.
            obj.DL_BZ_TIMER.Enabled = True
            m_DLBZFlag = 0
        End Try
    End Sub

    ''' <summary>
    ''' Reads a business card from the current scan, letting -13 pass as InitSDK does, and copies
    ''' name, phone, email, street, city, state and zip into the s_ fields; each GetBizData result
    ''' code is overwritten by the next call. s_id and s_dob stay empty on this path because
    ''' S_ClearFields cleared them.
    ''' </summary>
    Private Sub BZ_EXTRACT_BIZ(ByVal obj As Main)
        Try
            Dim lngRet As Integer
            Dim strBarcode As String = ""
            Dim strFirstName As String = ""
            Dim strMiddleName As String = ""
            Dim strLastName As String = ""
            Dim strTelephone As String = ""
            Dim strFax As String = ""
            Dim strEmail As String = ""
            Dim strCompanyName As String = ""
            Dim strStreetNum As String = ""
            Dim strStreet As String = ""
            Dim strCity As String = ""
            Dim strState As String = ""
            Dim strZip As String = ""
            Dim strCountry As String = ""
            Dim strMerged As String = ""
            lngRet = CBizScan.ProcessBizCard("")
            If lngRet < 0 And lngRet <> -13 Then
                BizError(lngRet)
                ' Set after the reset, which clears Label8, so that the caller sees the error.
                ResetScanner()
                obj.Label8.Text = "Scanner Error"
                obj.Label8.Visible = True
            Else
                lngRet = CBizScan.GetBizData(16, 0, strBarcode, strMerged)
                lngRet = CBizScan.GetBizData(5, 0, strFirstName, strMerged)
                lngRet = CBizScan.GetBizData(6, 0, strMiddleName, strMerged)
                lngRet = CBizScan.GetBizData(7, 0, strLastName, strMerged)
                lngRet = CBizScan.GetBizData(0, 0, strTelephone, strMerged)
                lngRet = CBizScan.GetBizData(1, 0, strFax, strMerged)
                lngRet = CBizScan.GetBizData(2, 0, strEmail, strMerged)
                lngRet = CBizScan.GetBizData(3, 0, strCompanyName, strMerged)
                lngRet = CBizScan.GetBizData(10, 0, strStreetNum, strMerged)
                lngRet = CBizScan.GetBizData(11, 0, strStreet, strMerged)
                lngRet = CBizScan.GetBizData(12, 0, strCity, strMerged)
                lngRet = CBizScan.GetBizData(13, 0, strState, strMerged)
                lngRet = CBizScan.GetBizData(14, 0, strZip, strMerged)
                lngRet = CBizScan.GetBizData(15, 0, strCountry, strMerged)

                s_fn = strFirstName
                s_mn = strMiddleName
                s_ln = strLastName
                s_tel = strTelephone
                s_email = strEmail
                s_addr = strStreet
                s_city = strCity
                s_state = strState
                s_zip = strZip
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Tears down the scanner and business card libraries and reinitialises all four through
    ''' InitSDK, whose result is not checked. It works on the default Main instance rather than a
    ''' caller's obj, and since it clears Label8, a caller that wants the error shown must set
    ''' Label8 afterwards.
    ''' </summary>
    Private Sub ResetScanner()
        CScanEx.UnInit()
        CBizScan.UnInitBizLibrary()
        Main.DL_BZ_TIMER.Enabled = True
        Main.Label8.Text = ""
        InitSDK()
    End Sub

#End Region

End Module
