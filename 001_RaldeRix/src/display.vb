Option Explicit On
Imports Microsoft.VisualBasic.FileIO.FileSystem
Module display

    'Developed from a simple function to display one authorisation file in a MsgBox
    '- as time progressed a facility was added to the form to display all the authorisation
    '  files
    'The items in Authorisation files are:
    '   LicenseNumber
    '   ExpiryDate
    '   Number of executions
    '   Customer Name 

    Dim MaxNumExecutionsLen As Short
    'MaxNumExecutionsLen - maximum char length of NumExecutions
    'has to be at least as long as the longest number that can be transfered in Stream Out record.
    'If they're are loads of deletes, then the total Streamlines Out will increase,
    ' and also the lines per unit should increase
    'so the executions should increase in a ratio of 3 lines out to 1 execution.
    'the shortest line is 10 chars plus cr+lf = 12 chars.  Not going to happen anway!

    Dim MaxCustomerNameLen As Short
    Dim MaxExpiryDateLen As Short
    Dim MaxCheckStringLen As Short

    Dim checkstring As String
    Dim ExpiryDate As String
    Dim NumExecutions As String
    Dim CustomerNumber As String

    Dim EncCustomerName As String
    Dim EncCheckString As String
    Dim EncExpiryDate As String
    Dim EncNumExecutions As String

    ''' <summary>
    ''' Each array has one element more than its length constant, and the loops start at 1, so
    ''' element 0 is read but never decoded. Whole arrays are read, so these bounds fix the record
    ''' layout.
    ''' </summary>
    Dim NumExec(0 To 4) As Short
    Dim CustName(0 To 30) As Short
    Dim ExpDate(0 To 10) As Short
    Dim CheckStrg(0 To 20) As Short

    Dim sm7auth As Short

    Dim Authbase As Short
    'Old Authorisation files started with key 77
    'The offset was incremented by 10 when the CalsaVex screen can out of calibration.
    'To correct the screen calibration, existing route files and the files in the PDA's
    'had to be resent.
    'To avoid transferring the data files, a new set of authorisation files is required
    'To avoid having to send two very similar authorisation files, we increment the key start by 10 each time
    'To avoid collisions
    'This number can only be incremented after each distribution of authorisation files to CalsaVex

    Dim HH_ID As String
    Dim key1 As Short, key2 As Short, key3 As Short, key4 As Short
    Dim exp_day As Short, exp_month As Short, exp_year As Short

    ''' <summary>
    ''' Lists every unit from 1 to 50 that has a file, one line each with unit number, licence and
    ''' date. Nothing is shown when no file decodes.
    ''' </summary>
    Public Function display_auths() As Short

        Dim FileName As String
        Dim i As Short, returnstring As String, results As String

        returnstring = ""
        For i = 1 To 50
            FileName = Publics.HomeDir & "\hhprogs\" & Publics.hh_prefix & "_auth" & i & ".txt"
            If file_exists(FileName) Then
                results = read_auth_file(FileName)
                If results <> "" Then returnstring = returnstring & i & "  " & results & Chr(13)
            End If
        Next
        If returnstring <> "" Then MsgBox(returnstring)
    End Function


    ''' <summary>
    ''' The file is read as four arrays in a fixed order: check string, customer name, expiry date,
    ''' executions. Changing the order or the array sizes misreads every later field.
    ''' </summary>
    Private Function read_auth_file(ByRef file_name As String) As String

        Dim LicenseNum As Integer, LicenseText As Object
        Dim i1 As Short

        'Constants to set array sizes in .txt authorisation file records
        MaxNumExecutionsLen = 4
        MaxCustomerNameLen = 30
        MaxExpiryDateLen = 10
        MaxCheckStringLen = 20

        Dim tempstring1 As Object
        Dim tempstring2 As Object
        Dim tempstring3 As String
        Dim tempstring4 As String
        Dim tempstring5 As String
        Dim tempstring6 As String

        Dim gyear As Short, gmonth As Short, gday As Short

        checkstring = "abcdefghij1234567890"

        ' This is reset on each call because the checks below can leave it at 16 after the
        ' previous file.
        Authbase = 6

        'Initialise authorisation file keys
        '***************************************************************
        '* All three files are coupled via the three key values        *
        '* The key are used to encrypt the three components of these   *
        '* files, and compliment each other. Change any file and no    *
        '* license will operate                                        *
        '***************************************************************
        FileOpen(1, file_name, OpenMode.Binary)
        'The keys are derived from the checkstring to give a value
        '- The following three key values are taken from within the .dat file ****

        FileGet(1, CheckStrg)
        FileGet(1, CustName)
        FileGet(1, ExpDate)
        FileGet(1, NumExec)

        ' Each key is the stored value at a fixed check-string position minus the plain character
        ' and Authbase. For example, a stored 104 at position 1 gives 104 - 97 - 6 = 1.
        key1 = CheckStrg(1) - Asc("a") - Authbase
        key2 = CheckStrg(6) - Asc("f") - Authbase
        key3 = CheckStrg(11) - Asc("1") - Authbase
        key4 = CheckStrg(16) - Asc("6") - Authbase

        'Get CustomerName for return by function
        NumExecutions = 0
        EncNumExecutions = ""
        For i1 = 1 To MaxNumExecutionsLen
            ' Only Authbase is subtracted here, with no key.
            tempstring3 = Chr(NumExec(i1) - Authbase)
            EncNumExecutions = EncNumExecutions & tempstring3
        Next
        EncNumExecutions = RTrim((EncNumExecutions))
        NumExecutions = Val(EncNumExecutions)

        'Handle decryption of earlier files
        'See declarations: Encrypting & Decrypting earlier files
        Dim Temp As Short
        ' Temp is zero only when the first decoded character has code 57. Otherwise the file is
        ' retried with Authbase raised by 10, and after that with it restored and key3 also
        ' subtracted.
        Temp = Asc(Microsoft.VisualBasic.Left((EncNumExecutions), 1)) - 57
        If Temp <> 0 Then
            'now check against version 6 encryption
            'Conditions set by incrementing this authbase setting by 10 with each authorisation file release
            'This is done to avoid sending old visits files
            'Not needed for version 7 & 8
            Authbase = Authbase + 10
            NumExecutions = 0
            EncNumExecutions = ""
            For i1 = 1 To MaxNumExecutionsLen
                tempstring3 = Chr(NumExec(i1) - Authbase)
                EncNumExecutions = EncNumExecutions & tempstring3
            Next
            EncNumExecutions = RTrim((EncNumExecutions))
            NumExecutions = Val(EncNumExecutions)
            Temp = Asc(Microsoft.VisualBasic.Left((EncNumExecutions), 1)) - 57
            If Temp <> 0 Then
                'now check against version 5 encryption
                Authbase = Authbase - 10
                NumExecutions = 0
                EncNumExecutions = ""
                For i1 = 1 To MaxNumExecutionsLen
                    'Authbase = 6 and everything else the same
                    tempstring3 = Chr(NumExec(i1) - key3 - Authbase)
                    EncNumExecutions = EncNumExecutions & tempstring3
                Next
                EncNumExecutions = RTrim((EncNumExecutions))
                NumExecutions = Val(EncNumExecutions)
                sm7auth = True
            Else
                sm7auth = False
            End If
        Else
            sm7auth = False
        End If

        'Get keys, and reset for version 6 authorisation files
        '- The following three key values are taken from within the .dat file ****
        key1 = CheckStrg(1) - Asc("a") - Authbase
        key2 = CheckStrg(6) - Asc("f") - Authbase
        key3 = CheckStrg(11) - Asc("1") - Authbase
        key4 = CheckStrg(16) - Asc("6") - Authbase

        ' Each key fills two decimal digits, assuming values from 0 to 99. For example, keys 1, 2,
        ' 3 and 4 give 4030201, which is padded to 04030201.
        LicenseNum = key1 + (key2 * 100) + (key3 * 10000) + (key4 * 1000000)
        LicenseText = CStr(LicenseNum)

        If Len(LicenseText) < 8 Then
            LicenseText = New String("0", 8 - Len(LicenseText)) + LicenseText
        End If

        'get customer name for return by function
        tempstring1 = ""
        EncCustomerName = ""
        For i1 = 1 To MaxCustomerNameLen
            tempstring3 = Chr(CustName(i1) - key1 - Authbase)
            EncCustomerName = EncCustomerName & tempstring3
        Next
        tempstring1 = RTrim((EncCustomerName))

        'get expiry date for return by function
        ExpiryDate = ""
        EncExpiryDate = ""
        For i1 = 1 To MaxExpiryDateLen
            tempstring3 = Chr(ExpDate(i1) - key2 - Authbase)
            EncExpiryDate = EncExpiryDate & tempstring3
        Next
        EncExpiryDate = RTrim((EncExpiryDate))
        ExpiryDate = EncExpiryDate

        'version 6 license date contains DD-MM-YYYY
        'version 5 license date contained DD/MM/YY

        Dim dateSeparator As String

        ' The date needs three parts with one of the two separators, or indexing the split result
        ' raises an error.
        If ExpiryDate.Split(New Char() {"-"c}).Length > 1 Then
            dateSeparator = "-"
        Else
            dateSeparator = "/"
        End If

        ' The date is rebuilt as part1-part0-part2, so DD-MM-YYYY becomes MM-DD-YYYY. Leading
        ' zeros are dropped because each part passes through a Short.
        gyear = ExpiryDate.Split(New Char() {CChar(dateSeparator)})(1)
        gmonth = ExpiryDate.Split(New Char() {CChar(dateSeparator)})(0)
        gday = ExpiryDate.Split(New Char() {CChar(dateSeparator)})(2)
        tempstring2 = gyear & "-" & gmonth & "-" & gday

        'Get Number of Executions for return by function
        NumExecutions = 0
        ' This count is decoded with Authbase alone, and it is not part of the returned text.
        EncNumExecutions = ""
        For i1 = 1 To MaxNumExecutionsLen
            tempstring3 = Chr(NumExec(i1) - Authbase)
            EncNumExecutions = EncNumExecutions & tempstring3
        Next
        EncNumExecutions = RTrim((EncNumExecutions))
        NumExecutions = Val(EncNumExecutions)


        ' File number 1 is also used by the audit and path routines, so it must be closed before
        ' they run.
        FileClose(1)

        'return to the calling function with a single string
        '- the LicenceNumber, followed by the Expiry Date
        read_auth_file = LicenseText & "  " & tempstring2

    End Function
End Module
