' Reads the raw SMBIOS table through WMI, walks its structures one by one and renders each as a
' labelled text block with a hex and ASCII dump. Voltage, cooling and temperature readings are
' also copied into a separate health panel. Startup runs main, which fills the form's default
' instance through GetData before the window opens; a timer then repeats the read and parse to
' refresh only the health panel. All parsing shares form-level state: pointer is the cursor into
' smbiosdata, p marks the current structure's start, sarray holds its strings, and data and data1
' accumulate the two outputs, so these must be reset before each new pass. Within a structure,
' GetRaw must run while pointer still sits on the type byte, and the string readers only after
' pointer has stepped over the formatted area.
Imports System.Management
Public Class Form1

    ''' <summary>
    ''' Port I/O entry points in inpout32.dll. A missing DLL only shows up when a call is made, as
    ''' an exception, and that is how GetSMBios detects it.
    ''' </summary>
    Public Declare Function Inp Lib "inpout32.dll" Alias "Inp32" (ByVal PortAddress As Integer) As Integer
    Public Declare Sub Outp Lib "inpout32.dll" Alias "Out32" (ByVal PortAddress As Integer, ByVal Value As Integer)

    Public version As String = " v1.2"
    ''' <summary>
    ''' Raw table bytes from WMI. The parser treats offset 0 as the first structure's type byte.
    ''' Each structure is a formatted area, whose length is in its second byte, followed by a string
    ''' set that ends in two nulls.
    ''' </summary>
    Dim smbiosdata() As Byte
    Dim ParsedData As String
    ''' <summary>
    ''' Read cursor into smbiosdata, shared by every parsing routine; it must be 0 at the start of
    ''' each pass.
    ''' </summary>
    Dim pointer As Integer = 0
    ''' <summary>
    ''' Full report text shown in TextBox1, rebuilt on every pass.
    ''' </summary>
    Dim data As String = ""
    ''' <summary>
    ''' Health text (voltage, fan and temperature readings) for TextBox2. Whether it is empty after
    ''' the first pass decides whether the panel and the refresh timer are used.
    ''' </summary>
    Dim data1 As String = ""
    Dim s1 As String
    Dim s2 As String
    Dim s3 As String
    ''' <summary>
    ''' Length of the raw table, recorded when it is read.
    ''' </summary>
    Dim bsize As Integer
    ''' <summary>
    ''' Offset of the current structure's type byte, set at the start of ParseData so fields can be
    ''' read at p plus their offset after pointer has moved on.
    ''' </summary>
    Dim p As Integer
    ''' <summary>
    ''' Set by the end-of-table structure to stop ExtractParseData; Timer1_Tick clears it before a
    ''' new pass.
    ''' </summary>
    Dim AtEnd As Boolean = False
    ''' <summary>
    ''' Count of structures parsed; it is never reset, so it keeps growing across refreshes.
    ''' </summary>
    Dim k As Integer = 0
    ''' <summary>
    ''' Set when a "skip" command-line argument is given.
    ''' </summary>
    Dim skip As Boolean = False
    Dim Health As Boolean = True
    ''' <summary>
    ''' Strings of the current structure. Index 0 is a placeholder, so a structure's 1-based string
    ''' number can index it directly.
    ''' </summary>
    Dim sarray As New ArrayList
    ''' <summary>
    ''' String number read from the field currently being printed.
    ''' </summary>
    Dim sn As Integer
    ''' <summary>
    ''' BIOS release date parsed from type 0. It is only ever set, never cleared, so it carries over
    ''' between refreshes.
    ''' </summary>
    Dim d1 As Date
    ''' <summary>
    ''' Fixed cutoff compared with d1 in the temperature probe case.
    ''' </summary>
    Dim d2 As Date = #4/1/2012#
    ''' <summary>
    ''' Base board product string from type 2, used with d1 and d2 in the type 28 adjustment.
    ''' Structures are parsed in table order, so it holds a value only if the type 2 structure came
    ''' before the probe.
    ''' </summary>
    Dim pn As String


    ''' <summary>
    ''' Runs on the form's default instance, so the data filled in here is what Application.Run
    ''' displays. The timer is enabled only when the first pass produced health data; without such
    ''' readings the window shows one static report.
    ''' </summary>
    Shared Sub main(ByVal args As String())
        Dim arg As String
        For Each arg In args
            ' Any argument equal to "skip" makes GetData end the process right after the hardware
            ' read, before anything is parsed or shown.
            If arg = "skip" Then
                Form1.skip = True
            End If
        Next
        Form1.GetData()
        If Form1.data1 <> "" Then
            Form1.Timer1.Enabled = True
        End If


        Form1.Text &= Form1.version

        Application.Run(Form1)

    End Sub
    ''' <summary>
    ''' First pass: reads the table, parses it into data and data1, and sizes the window for one or
    ''' two text boxes depending on whether health data was found.
    ''' </summary>
    Private Sub GetData()

        GetSMBios()


        ' End stops the whole process here, so with "skip" only GetSMBios (the port write and the
        ' WMI query) runs.
        If skip = True Then
            End
        End If

        ExtractParseData()

        TextBox1.Text = data
        ' Puts the caret at the top so the box opens at the start of the text instead of the end.
        TextBox1.SelectionStart = 0
        If data1 <> "" Then

            ' Widens the window to fit both boxes side by side; the added 75 here and the 25 below
            ' are margins around the boxes.
            Me.Width = TextBox1.Width + TextBox2.Width + 75
            TextBox2.Text = tabz(2) & "Health Data" & vbNewLine & vbNewLine & data1
            TextBox2.SelectionStart = 0

            TextBox2.Show()
        Else

            Me.Width = TextBox1.Width + 25
        End If
        

    End Sub
    ''' <summary>
    ''' Refresh pass called by the timer. It rebuilds data as well, but only TextBox2 is updated, so
    ''' the main report stays as first shown.
    ''' </summary>
    Private Sub GetData1()

        GetSMBios()


        ExtractParseData()


        TextBox2.Text = tabz(2) & "Health Data" & vbNewLine & vbNewLine & data1
        TextBox2.SelectionStart = 0
        ' Repaints the box right away instead of waiting for the next paint message.
        TextBox2.Refresh()


    End Sub
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        ' Stopping the timer first keeps another tick from starting while the WMI read and reparse
        ' run.
        Timer1.Stop()
        ' Both resets are required. With AtEnd still True from the last pass, ExtractParseData
        ' would return at once, and a nonzero pointer would start mid-table.
        pointer = 0
        AtEnd = False
        data = ""
        ' Clearing data1 keeps old readings from piling up under the new ones.
        data1 = ""
        GetData1()
        Timer1.Start()

    End Sub

    ''' <summary>
    ''' Starts data with the report heading, writes to a hardware port through inpout32.dll, then
    ''' loads the raw table from WMI into smbiosdata. Errors end the program only when no earlier
    ''' table is held, so a failed refresh keeps parsing the previous bytes.
    ''' </summary>
    Private Sub GetSMBios()
        data = tabz(4) & "SMI BIOS Information" & vbCrLf

        Try
            ' If the DLL cannot be loaded the call throws. The catch notes this in the report and
            ' carries on with the WMI read.
            Outp(&HB2, &H77)
        Catch
            data &= tabz(3) & "(inpout32.dll is missing No Health Data)" & vbCrLf
        End Try
        data &= vbCrLf

        Dim searcher As ManagementObjectSearcher

        Try
            ' MSSmBios_RawSMBiosTables in root\WMI exposes the firmware's SMBIOS table as the
            ' SMBiosData byte array.
            searcher = New ManagementObjectSearcher("root\WMI", "SELECT * FROM MSSmBios_RawSMBiosTables")
            Dim smbiosTable As ManagementObject

            ' If the query returns several instances, the last one read wins.
            For Each smbiosTable In searcher.Get()
                If smbiosTable.Item("SMBiosData") Is Nothing Then
                    ' End terminates the process as soon as the message box closes.
                    MsgBox("Error getting SMBios Data", MsgBoxStyle.Critical)
                    End
                Else
                    smbiosdata = smbiosTable.Item("SMBiosData")
                    bsize = smbiosdata.Length
                End If
            Next

        Catch err As ManagementException
            MessageBox.Show("An error occurred while querying for WMI data: " & err.Message)
            ' On a refresh smbiosdata still holds the earlier table, so after the message parsing
            ' continues on those bytes.
            If smbiosdata Is Nothing Then End
        End Try

    End Sub
    ''' <summary>
    ''' Renders one structure whose type byte is at pointer, and leaves pointer on the next
    ''' structure's type byte. Each case prints a heading and a raw dump, steps pointer over the
    ''' formatted area using the length byte, and reads the strings. It ends with pointer on the
    ''' last null of the string set, so the closing increment moves past it. Example: a structure at
    ''' 0 of length 24 with strings "A" and "B" has its final null at 28, and the next structure
    ''' starts at 29.
    ''' </summary>
    Private Sub ParseData(ByVal type As Object)
        ' p keeps the structure start, because pointer moves into the string set before the fields
        ' are read.
        p = pointer
        Select Case type

            Case 0
                data &= "[BIOS Information] (Type 0)" & vbCrLf

                ' GetRaw must run first, while pointer is still on the type byte it dumps from.
                GetRaw()
                ' The length byte at offset 1 covers the formatted area only, so pointer now sits
                ' on the first string, or on the first terminating null when there are none.
                pointer = pointer + smbiosdata(pointer + 1)
                GetSarray()
                ' Each such field holds a 1-based string number, and 0 means the field has no
                ' string, hence the checks.
                sn = smbiosdata(p + 4)
                If sn <> 0 Then
                    data &= "  BIOS Vendor" & tabz(4) & "String" & sn & " - " & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                End If

                sn = smbiosdata(p + 5)
                If sn <> 0 Then
                    data &= "  BIOS Version" & tabz(4) & "String" & sn & " - " & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                End If

                sn = smbiosdata(p + 8)
                If sn <> 0 Then
                    data &= "  Release Date" & tabz(4) & "String" & sn & " - " & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                    ' The string is read month first, as SMBIOS writes it, whatever the culture. A
                    ' string that cannot be parsed throws FormatException.
                    d1 = Date.Parse(sarray(sn), Globalization.CultureInfo.InvariantCulture)
                End If

                ' After the string set is read, pointer rests on its final null. With no strings
                ' it is on the first of the two nulls instead, and this step moves it to the
                ' second, so the closing increment lands on the next structure in both cases.
                If smbiosdata(pointer) = 0 And smbiosdata(pointer + 1) = 0 Then
                    pointer = pointer + 1
                End If
                data &= vbCrLf

            Case 1
                data &= "[System Information] (Type 1)" & vbCrLf


                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1)
                GetSarray()
                sn = smbiosdata(p + 4)
                If sn <> 0 Then
                    data &= "  Manufacturer" & tabz(4) & "String" & sn & " - " & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                End If


                sn = smbiosdata(p + 5)
                If sn <> 0 Then
                    data &= "  Product Name" & tabz(4) & "String" & sn & " - " & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                End If

                sn = smbiosdata(p + 6)
                If sn <> 0 Then
                    data &= "  Version" & tabz(5) & "String" & sn & " - " & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                End If

                sn = smbiosdata(p + 7)
                If sn <> 0 Then
                    data &= "  Serial Number" & tabz(4) & "String" & sn & " - " & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                End If

                sn = smbiosdata(p + 25)
                If sn <> 0 Then
                    data &= "  SKU Number" & tabz(4) & "String" & sn & " - " & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                End If

                sn = smbiosdata(p + 26)
                If sn <> 0 Then
                    data &= "  Family" & tabz(5) & "String" & sn & " - " & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                End If

                ' GetUUID reads 16 bytes from p + 8 and does not use the string cursor.
                data &= "  UUID" & tabz(5) & GetUUID() & vbCrLf
                If smbiosdata(pointer) = 0 And smbiosdata(pointer + 1) = 0 Then
                    pointer = pointer + 1
                End If
                data &= vbCrLf



            Case 2
                data &= "[Base Board Information] (Type 2)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1)
                GetSarray()
                sn = smbiosdata(p + 4)
                If sn <> 0 Then
                    data &= "  Manufacturer" & tabz(4) & "String" & sn & " - " & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                End If


                sn = smbiosdata(p + 5)
                If sn <> 0 Then
                    data &= "  Product" & tabz(5) & "String" & sn & " - " & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                    ' Kept for the temperature adjustment in the type 28 case.
                    pn = sarray(sn)
                End If

                sn = smbiosdata(p + 6)
                If sn <> 0 Then
                    data &= "  Version" & tabz(5) & "String" & sn & " - " & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                End If

                sn = smbiosdata(p + 7)
                If sn <> 0 Then
                    data &= "  Serial Number" & tabz(4) & "String" & sn & " - " & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                End If

                sn = smbiosdata(p + 8)
                If sn <> 0 Then
                    data &= "  Asset Tag" & tabz(4) & "String" & sn & " - " & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                End If

                sn = smbiosdata(p + 10)
                If sn <> 0 Then
                    data &= "  Location in Chassis" & tabz(3) & "String" & sn & " - " & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                End If


                If smbiosdata(pointer) = 0 And smbiosdata(pointer + 1) = 0 Then
                    pointer = pointer + 1
                End If
                data &= vbCrLf


            Case 3
                data &= "[System Enclosure] (Type 3)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1)
                GetSarray()
                sn = smbiosdata(p + 4)
                If sn <> 0 Then
                    data &= "  Manufacturer" & tabz(4) & "String" & sn & " - " & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                End If


                sn = smbiosdata(p + 6)
                If sn <> 0 Then
                    data &= "  Version" & tabz(5) & "String" & sn & " - " & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                End If

                sn = smbiosdata(p + 7)
                If sn <> 0 Then
                    data &= "  Serial Number" & tabz(4) & "String" & sn & " - " & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                End If

                sn = smbiosdata(p + 8)
                If sn <> 0 Then
                    data &= "  Asset Tag" & tabz(4) & "String" & sn & " - " & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                End If

                If smbiosdata(pointer) = 0 And smbiosdata(pointer + 1) = 0 Then
                    pointer = pointer + 1
                End If
                data &= vbCrLf

            Case 4
                data &= "[Processor Information] (Type 4)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1)
                GetSarray()
                sn = smbiosdata(p + 4)
                If sn <> 0 Then
                    data &= "  Socket Designation" & tabz(3) & "String" & sn & " - " & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                End If


                sn = smbiosdata(p + 7)
                If sn <> 0 Then
                    data &= "  Processor Manufacturer" & tabz(3) & "String" & sn & " -" & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                End If

                sn = smbiosdata(p + 16)
                If sn <> 0 Then
                    data &= "  Processor Version" & tabz(4) & "String" & sn & " -" & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                End If

                sn = smbiosdata(p + 32)
                If sn <> 0 Then
                    data &= "  Serial Number" & tabz(4) & "String" & sn & " -" & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                End If


                sn = smbiosdata(p + 33)
                If sn <> 0 Then
                    data &= "  Asset Tag" & tabz(4) & "String" & sn & " -" & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                End If

                sn = smbiosdata(p + 34)
                If sn <> 0 Then
                    data &= "  Part Number" & tabz(4) & "String" & sn & " -" & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                End If

                If smbiosdata(pointer) = 0 And smbiosdata(pointer + 1) = 0 Then
                    pointer = pointer + 1
                End If
                data &= vbCrLf


            Case 5
                data &= "[Memory Controller Info] (Type 5)" & vbCrLf

                GetRaw()
                ' For types whose strings are not read, one more than the length is added. This
                ' lands on the second null of a string set that is just the two nulls, and the
                ' closing increment then reaches the next structure.
                pointer = pointer + smbiosdata(pointer + 1) + 1
                data &= vbCrLf

            Case 6
                data &= "[Memory Module Information] (Type 6)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1)

                ' GetString hands out strings in order from pointer, so the field is printed only
                ' when its number is 1, which makes the first string read the right one.
                If smbiosdata(p + 4) = 1 Then
                    data &= "  Socket Designation" & tabz(3) & "String1 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If

                If smbiosdata(pointer) = 0 And smbiosdata(pointer + 1) = 0 Then
                    pointer = pointer + 1
                End If
                data &= vbCrLf

            Case 7
                data &= "[Cache Information] (Type 7)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1)

                If smbiosdata(p + 4) = 1 Then
                    data &= "  Socket Designation" & tabz(3) & "String1 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If

                
                If smbiosdata(pointer) = 0 And smbiosdata(pointer + 1) = 0 Then
                    pointer = pointer + 1
                End If
                data &= vbCrLf
                
            Case 8
                data &= "[Port Connector Information] (Type 8)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1)
                ' Here any nonzero number counts. The first call returns the first string and the
                ' second call returns the next one, whatever numbers the fields hold.
                If smbiosdata(p + 4) <> 0 Then
                    data &= "  Internal Reference Designator" & tabz(2) & "String1 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If
                If smbiosdata(p + 6) <> 0 Then
                    data &= "  External Reference Designator" & tabz(2) & "String2 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If

                If smbiosdata(pointer) = 0 And smbiosdata(pointer + 1) = 0 Then
                    pointer = pointer + 1
                End If
                data &= vbCrLf
                
            Case 9
                data &= "[System Slots Information] (Type 9)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1)
                If smbiosdata(p + 4) = 1 Then
                    data &= "  Slot Designation" & tabz(4) & "String1 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If


                If smbiosdata(pointer) = 0 And smbiosdata(pointer + 1) = 0 Then
                    pointer = pointer + 1
                End If
                data &= vbCrLf
                
            Case 10
                data &= "[Onboard Devices Info] (Type 10)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1)
                If smbiosdata(p + 5) = 1 Then
                    data &= "  Description String" & tabz(4) & "String1 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If


                ' Reads the remaining strings so pointer reaches the set's final null before the
                ' terminator check.
                GetSarray()
                If smbiosdata(pointer) = 0 And smbiosdata(pointer + 1) = 0 Then
                    pointer = pointer + 1
                End If
                data &= vbCrLf

            Case 11

                data &= "[OEM Strings] (Type 11)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1)

                ' The count at offset 4 gives how many strings to print, each taken in order by
                ' GetString.
                For j As Integer = 1 To smbiosdata(p + 4)
                    data &= "  " & tabz(5) & "String" & j & " - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                Next

                If smbiosdata(pointer) = 0 And smbiosdata(pointer + 1) = 0 Then
                    pointer = pointer + 1
                End If
                data &= vbCrLf

            Case 12

                data &= "[Sys Configuration Opt] (Type 12)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1)
                If smbiosdata(p + 4) = 1 Then
                    data &= "  " & tabz(5) & "String1 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If

                GetSarray()
                If smbiosdata(pointer) = 0 And smbiosdata(pointer + 1) = 0 Then
                    pointer = pointer + 1
                End If
                data &= vbCrLf
                

            Case 13
                data &= "[Bios Language Info] (Type 13)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1)
                If smbiosdata(p + 21) = 1 Then
                    data &= "  Current Language" & tabz(4) & "String1 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If


                GetSarray()
                If smbiosdata(pointer) = 0 And smbiosdata(pointer + 1) = 0 Then
                    pointer = pointer + 1
                End If
                data &= vbCrLf

            Case 14
                data &= "[Group Associations] (Type 14)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1)
                If smbiosdata(p + 4) = 1 Then
                    data &= "  Group Name" & tabz(4) & "String1 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If

                If smbiosdata(pointer) = 0 And smbiosdata(pointer + 1) = 0 Then
                    pointer = pointer + 1
                End If
                data &= vbCrLf

            Case 15

                data &= "[System Event Log] (Type 15)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1) + 1
                data &= vbCrLf

            Case 16

                data &= "[Physical Memory Array] (Type 16)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1) + 1
                data &= vbCrLf

            Case 17
                data &= "[Memory Device] (Type 17)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1)
                GetSarray()
                sn = smbiosdata(p + 16)
                ' Each field prints only when its number equals the exact position checked here, 1
                ' to 6 in turn. Other numbers are skipped even though sarray holds those strings.
                If smbiosdata(p + 16) = 1 Then
                    data &= "  Device Locator" & tabz(4) & "String" & sn & " - " & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                End If
                sn = smbiosdata(p + 17)
                If smbiosdata(p + 17) = 2 Then
                    data &= "  Bank Locator" & tabz(4) & "String" & sn & " - " & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                End If

                sn = smbiosdata(p + 23)
                If smbiosdata(p + 23) = 3 Then
                    data &= "  Manufacturer" & tabz(4) & "String" & sn & " - " & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                End If

                sn = smbiosdata(p + 24)
                If smbiosdata(p + 24) = 4 Then
                    data &= "  Serial Number" & tabz(4) & "String" & sn & " - " & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                End If

                sn = smbiosdata(p + 25)
                If smbiosdata(p + 25) = 5 Then
                    data &= "  Asset Tag" & tabz(4) & "String" & sn & " - " & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                End If

                sn = smbiosdata(p + 26)
                If smbiosdata(p + 26) = 6 Then
                    data &= "  Part Number" & tabz(4) & "String" & sn & " - " & Chr(34) & sarray(sn) & Chr(34) & vbCrLf
                End If

                If smbiosdata(pointer) = 0 And smbiosdata(pointer + 1) = 0 Then
                    pointer = pointer + 1
                End If
                data &= vbCrLf

            Case 18
                data &= "[32 Bit Mem Err Info] (Type 18)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1) + 1
                data &= vbCrLf

            Case 19
                data &= "[Array Mapped Addr] (Type 19)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1) + 1
                data &= vbCrLf

            Case 20
                data &= "[Memory Mapped Addr] (Type 20)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1) + 1
                data &= vbCrLf


            Case 21
                data &= "[Built-in Pointing Device] (Type 21)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1) + 1
                data &= vbCrLf

            Case 22
                data &= "[Portable Battery Type] (Type 22)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1)
                ' Each field is printed only when its number equals its place in this sequence,
                ' matching the order in which successive GetString calls hand out the strings.
                If smbiosdata(p + 4) = 1 Then
                    data &= "  Location" & tabz(4) & "String1 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If

                If smbiosdata(p + 5) = 2 Then
                    data &= "  Manufactorer" & tabz(4) & "String2 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If

                If smbiosdata(p + 6) = 3 Then
                    data &= "  Manufacturer Date" & tabz(4) & "String3 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If

                If smbiosdata(p + 7) = 4 Then
                    data &= "  Serial Number" & tabz(4) & "String4 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If

                If smbiosdata(p + 8) = 5 Then
                    data &= "  Device Name" & tabz(4) & "String5 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If

                If smbiosdata(p + 14) = 6 Then
                    data &= "  SBDS Version" & tabz(4) & "String6 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If

                If smbiosdata(p + 20) = 7 Then
                    data &= "  SBDS Device Chemistry" & tabz(4) & "String7 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If

                ' Reads what is left of the string set so the terminator check starts from its
                ' final null.
                GetSarray()
                If smbiosdata(pointer) = 0 And smbiosdata(pointer + 1) = 0 Then
                    pointer = pointer + 1
                End If
                data &= vbCrLf


            Case 23
                data &= "[System Reset] (Type 23)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1) + 1
                data &= vbCrLf

            Case 24
                data &= "[Hardware Security] (Type 24)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1) + 1
                data &= vbCrLf

            Case 25
                data &= "[System Power Controls] (Type 25)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1) + 1
                data &= vbCrLf

            Case 26
                data &= "[Voltage Probe] (Type 26)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1)

                If smbiosdata(p + 4) = 1 Then
                    data &= "  Description" & tabz(4) & "String1 - " & Chr(34) & GetString() & Chr(34) & vbCrLf

                End If


                If smbiosdata(pointer) = 0 And smbiosdata(pointer + 1) = 0 Then
                    pointer = pointer + 1
                End If

                ' The voltage words are little-endian pairs divided by 1000 for display. Example:
                ' bytes E4 0C give 228 + 12 × 256 = 3300, shown as 3.300.
                Dim MinV, MaxV, Volts As Double

                ' The minimum comes from offset 8 and the maximum from offset 6.
                MinV = (smbiosdata(p + 8) + smbiosdata(p + 9) * 256) / 1000
                MaxV = (smbiosdata(p + 6) + smbiosdata(p + 7) * 256) / 1000
                Volts = (smbiosdata(p + 20) + smbiosdata(p + 21) * 256) / 1000

                ' Only the low byte of the two-byte handle is printed.
                data &= tabz(5) & "Handle = " & smbiosdata(p + 2) & vbCrLf
                ' Each reading is also appended to data1 for the health panel.
                data1 &= " Handle = " & smbiosdata(p + 2) & vbCrLf
                data &= tabz(5) & "Minimum Value = " & MinV.ToString("0.000") & vbCrLf
                data1 &= " Minimum Value = " & MinV.ToString("0.000") & vbCrLf
                data &= tabz(5) & "Maxium Value = " & MaxV.ToString("0.000") & vbCrLf
                data1 &= " Maxium Value = " & MaxV.ToString("0.000") & vbCrLf
                data &= tabz(5) & "Resolution = " & smbiosdata(p + 10) + smbiosdata(p + 11) * 256 & vbCrLf
                data &= tabz(5) & "Tolerance = " & smbiosdata(p + 12) + smbiosdata(p + 13) * 256 & vbCrLf
                data &= tabz(5) & "Accuracy = " & smbiosdata(p + 14) + smbiosdata(p + 15) * 256 & vbCrLf
                data &= tabz(5) & "Volts = " & Volts.ToString("0.000") & vbCrLf
                data1 &= " Volts = " & Volts.ToString("0.000") & vbCrLf

                data &= vbCrLf
                data1 &= vbCrLf

            Case 27
                data &= "[Cooling Device] (Type 27)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1)
                ' The low four bits of byte 6 give the location code shown below.
                Dim loc As Integer = smbiosdata(p + 6) And &HF


                data &= tabz(5) & "Location = " & loc & vbCrLf
                If smbiosdata(p + 14) = 1 Then
                    data &= "  Description" & tabz(4) & "String1 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If

                If smbiosdata(pointer) = 0 And smbiosdata(pointer + 1) = 0 Then
                    pointer = pointer + 1
                End If

                ' The speed word at offsets 12 and 13 is read only when the formatted area is
                ' longer than 12 bytes.
                If smbiosdata(p + 1) > 12 Then
                    Dim RPM As Double = smbiosdata(p + 12) + smbiosdata(p + 13) * 256
                    ' A value of 32768 is left out, and then no health entry is written for that
                    ' device.
                    If RPM <> 32768 Then
                        data1 &= " Handle = " & smbiosdata(p + 2) & vbCrLf
                        ' Only location code 3 gets a label in the panel.
                        If loc = 3 Then
                            data1 &= " Location = Fan" & vbCrLf
                        End If


                        data &= tabz(5) & "RPM = " & RPM & vbCrLf
                        data1 &= " RPM = " & RPM & vbCrLf & vbCrLf
                    End If
                End If

                data &= vbCrLf

            Case 28
                data &= "[Temperature Probe] (Type 28)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1)
                If smbiosdata(p + 4) = 1 Then
                    data &= "  Description" & tabz(4) & "String1 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If

                If smbiosdata(pointer) = 0 And smbiosdata(pointer + 1) = 0 Then
                    pointer = pointer + 1
                End If
                ' The low four bits of byte 5 give the location; codes 3 and 7 get labels in the
                ' health panel.
                Dim loc As Integer = smbiosdata(p + 5) And &HF
                data &= tabz(5) & "Handle = " & smbiosdata(p + 2) & vbCrLf
                data1 &= " Handle = " & smbiosdata(p + 2) & vbCrLf
                data &= tabz(5) & "Location = " & loc & vbCrLf
                If loc = 3 Then
                    data1 &= " Location = Processor" & vbCrLf
                End If
                If loc = 7 Then
                    data1 &= " Location = Motherboard" & vbCrLf
                End If
                ' Temperatures are read as tenths of a degree: bytes 2C 01 give 44 + 256 = 300,
                ' shown as 30.0.
                Dim tempv As Double = (smbiosdata(p + 8) + smbiosdata(p + 9) * 256) / 10
                Dim temp As String = tempv.ToString("0.0")
                data &= tabz(5) & "Minimum Value = " & temp & vbCrLf
                data1 &= " Minimum Value = " & temp & vbCrLf


                tempv = (smbiosdata(p + 6) + smbiosdata(p + 7) * 256) / 10
                temp = tempv.ToString("0.0")
                data &= tabz(5) & "Maxium Value = " & temp & vbCrLf
                data1 &= " Maxium Value = " & temp & vbCrLf

                data &= tabz(5) & "Resolution = " & smbiosdata(p + 10) + smbiosdata(p + 11) * 256 & vbCrLf
                data &= tabz(5) & "Tolerance = " & smbiosdata(p + 12) + smbiosdata(p + 13) * 256 & vbCrLf
                data &= tabz(5) & "Accuracy = " & smbiosdata(p + 14) + smbiosdata(p + 15) * 256 & vbCrLf
                ' The displayed reading comes from offsets 20 and 21.
                tempv = (smbiosdata(p + 20) + smbiosdata(p + 21) * 256) / 10

                ' Lowers the reading by 5 only for the probe whose handle low byte is 9, when the
                ' base board product was "C94" and the release date is before d2. pn and d1 come
                ' from types 2 and 0, so this relies on those structures being parsed first.
                If smbiosdata(p + 2) = 9 And pn = "C94" And d1 < d2 Then
                    tempv -= 5
                End If

                temp = tempv.ToString("0.0")
                data &= tabz(5) & "Degrees C = " & temp & vbCrLf
                data1 &= " Degrees C = " & temp & vbCrLf

                data &= vbCrLf
                data1 &= vbCrLf
            Case 29
                data &= "[Electrical Current Probe] (Type 29)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1)
                If smbiosdata(p + 4) = 1 Then
                    data &= "  Description" & tabz(4) & "String1 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If


                If smbiosdata(pointer) = 0 And smbiosdata(pointer + 1) = 0 Then
                    pointer = pointer + 1
                End If
                data &= vbCrLf

            Case 30
                data &= "[Out-of-Band Remote Access] (Type 30)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1)

                If smbiosdata(p + 4) = 1 Then
                    data &= "  Manufacturer Name" & tabz(4) & "String1 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If


                If smbiosdata(pointer) = 0 And smbiosdata(pointer + 1) = 0 Then
                    pointer = pointer + 1
                End If
                data &= vbCrLf

            Case 32
                data &= "[System Boot Status] (Type 32)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1) + 1
                data &= vbCrLf

            Case 33
                data &= "[Memory Error Information] (Type 33)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1) + 1
                data &= vbCrLf

            Case 34
                data &= "[Management Component] (Type 34)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1)
                If smbiosdata(p + 4) = 1 Then
                    data &= "  Description" & tabz(4) & "String1 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If

                If smbiosdata(pointer) = 0 And smbiosdata(pointer + 1) = 0 Then
                    pointer = pointer + 1
                End If
                data &= vbCrLf

            Case 35
                data &= "[Device Component] (Type 35)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1)

                If smbiosdata(p + 4) = 1 Then
                    data &= " Description" & tabz(4) & "String1 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If


                If smbiosdata(pointer) = 0 And smbiosdata(pointer + 1) = 0 Then
                    pointer = pointer + 1
                End If
                data &= vbCrLf

            Case 36
                data &= "[Device Threshold Data] (Type 36)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1) + 1
                data &= vbCrLf

            Case 37
                data &= "[Memory Channel] (Type 37)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1) + 1
                data &= vbCrLf

            Case 38
                data &= "[IMPI Device Information] (Type 38)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1) + 1
                data &= vbCrLf

            Case 39
                data &= "[System Power Supply] (Type 39)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1)

                If smbiosdata(p + 5) = 1 Then
                    data &= "  Location" & tabz(5) & "String1 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If

                If smbiosdata(p + 6) = 2 Then
                    data &= "  Device Name" & tabz(4) & "String2 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If

                If smbiosdata(p + 7) = 3 Then
                    data &= "  Manufacturer" & tabz(4) & "String3 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If

                If smbiosdata(p + 8) = 4 Then
                    data &= "  Serial Number" & tabz(4) & "String4 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If

                If smbiosdata(p + 9) = 5 Then
                    data &= "  Asset Tag" & tabz(4) & "String5 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If

                If smbiosdata(p + 10) = 6 Then
                    data &= "  Model Part Number" & tabz(3) & "String6 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If

                If smbiosdata(p + 11) = 7 Then
                    data &= "  Revision Level" & tabz(4) & "String7 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If


                GetSarray()
                If smbiosdata(pointer) = 0 And smbiosdata(pointer + 1) = 0 Then
                    pointer = pointer + 1
                End If
                data &= vbCrLf

            Case 40
                data &= "[Additional Information] (Type 40)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1) + 1
                data &= vbCrLf

            Case 41
                data &= "[Onboard Devices Info] (Type 41)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1)
                If smbiosdata(p + 4) = 1 Then
                    data &= "  Reference Designation" & tabz(3) & "String1 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If


                If smbiosdata(pointer) = 0 And smbiosdata(pointer + 1) = 0 Then
                    pointer = pointer + 1
                End If
                data &= vbCrLf

            Case 126
                data &= "[Inactive] (Type 126)" & vbCrLf

                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1) + 1
                data &= vbCrLf

            Case 127
                data &= "[End of Table] (Type 127)" & vbCrLf

                GetRaw()
                ' Stops the loop. No further parsing happens after this structure.
                AtEnd = True


            ' For unknown types, up to six strings are printed while the byte at pointer is not
            ' null. After the last string GetString leaves pointer on the final null, so the
            ' remaining checks fail and printing stops.
            Case Else
                data &= "[Unknown]" & vbCrLf
                GetRaw()
                pointer = pointer + smbiosdata(pointer + 1)
                If smbiosdata(pointer) <> 0 Then
                    data &= "  String" & tabz(5) & "String1 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If

                If smbiosdata(pointer) <> 0 Then
                    data &= "  String" & tabz(5) & "String2 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If

                If smbiosdata(pointer) <> 0 Then
                    data &= "  String" & tabz(5) & "String3 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If

                If smbiosdata(pointer) <> 0 Then
                    data &= "  String" & tabz(5) & "String4 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If

                If smbiosdata(pointer) <> 0 Then
                    data &= "  String" & tabz(5) & "String5 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If

                If smbiosdata(pointer) <> 0 Then
                    data &= "  String" & tabz(5) & "String6 - " & Chr(34) & GetString() & Chr(34) & vbCrLf
                End If

                If smbiosdata(pointer) = 0 And smbiosdata(pointer + 1) = 0 Then
                    pointer = pointer + 1
                End If
                data &= vbCrLf


        End Select
        ' Steps past the final null of the string set onto the next type byte.
        pointer = pointer + 1
    End Sub
    ''' <summary>
    ''' Joins the 16 bytes at p + 8 as two-digit hex in stored order, with no separators.
    ''' </summary>
    Private Function GetUUID() As String

        Dim x As String = ""
        Dim i As Integer = p + 8

        For j As Integer = 0 To 15
            x &= FormUUID(smbiosdata(i + j))
        Next
        Return x

    End Function
    ''' <summary>
    ''' Hex drops leading zeros, so values below 16 get one added: 10 gives "A", which is padded to
    ''' "0A".
    ''' </summary>
    Private Function FormUUID(ByVal value) As String

        Dim x As String = ""
        x = Hex(value)

        If value < 16 Then
            x = "0" & x
        End If

        Return x
    End Function 'FormUUID

    ''' <summary>
    ''' Tests only bit 0: 5 And 1 is 1, which gives " - 1 (Yes)" with a line break, while 4 gives "
    ''' - 0 (No)".
    ''' </summary>
    Private Function IsBitOn(ByVal y As Object) As String
        Dim x As String = ""
        y = y And &H1
        If y = 0 Then
            x = " - 0 (No)" & vbCrLf
        Else
            x = " - 1 (Yes)" & vbCrLf
        End If
        Return x


    End Function
    ''' <summary>
    ''' Builds x tab characters for column alignment; a count of 0 or less yields an empty string.
    ''' </summary>
    Private Function tabz(ByVal x As Object) As String
        Dim y As String = ""

        For m = 1 To x
            y &= vbTab
        Next
        Return y

    End Function
    ''' <summary>
    ''' Reads the whole string set into sarray. The empty string that ends the loop is also added.
    ''' With no strings the set is just the placeholder and one empty entry. After GetString calls it
    ''' reads only the strings left, so pointer ends on the null that ends the set.
    ''' </summary>
    Private Sub GetSarray()
        Dim x As String = ""
        sarray.Clear()
        sarray.Add("Place Holder")

        Do
            x = GetString()
            sarray.Add(x)
        Loop Until x = ""

    End Sub
    ''' <summary>
    ''' Reads a null-terminated string starting at pointer. After a non-empty string it steps past
    ''' the null. At a null with nothing read it returns "" and leaves pointer on that null, which
    ''' is how callers find the end of the string set without overrunning it.
    ''' </summary>
    Private Function GetString() As String
        Dim y As String = ""
        While True
            If smbiosdata(pointer) = 0 Then
                If y <> "" Then
                    pointer += 1
                End If
                Return y
            Else
                y &= Chr(smbiosdata(pointer))
                pointer += 1
            End If
        End While


    End Function

    ''' <summary>
    ''' Parses structures from pointer until the end-of-table type sets AtEnd. Each call must leave
    ''' pointer on the next type byte, or the rest of the table is misread.
    ''' </summary>
    Private Sub ExtractParseData()

        Do Until AtEnd

            k += 1
            ' The type byte is passed boxed as Object, and Select Case compares it numerically.
            ParseData(smbiosdata(pointer))

        Loop

    End Sub
    ''' <summary>
    ''' Finds the two nulls that end the current structure and dumps from the type byte through the
    ''' second null. The search starts at the end of the formatted area so zero bytes inside the
    ''' fields are not taken for the terminator. If no pair is found, nothing is printed.
    ''' </summary>
    Private Sub GetRaw()
        Dim pos As Integer = pointer + smbiosdata(pointer + 1)
        For i = pos To smbiosdata.Length - 1
            If smbiosdata(i) = 0 And smbiosdata(i + 1) = 0 Then
                PrintRaw(i + 1)
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes bytes from pointer through k1 inclusive as lines of 16: two-digit hex values, then an
    ''' ASCII column in which bytes below 32 or above 127 show as dots.
    ''' </summary>
    Private Sub PrintRaw(ByVal k1)
        Dim output As String = ""
        Dim rt As String = ""
        Dim x As Integer = 0
        For i = pointer To k1
            If smbiosdata(i) < 16 Then
                output &= "0" & Hex(smbiosdata(i)) & " "
            Else
                output &= Hex(smbiosdata(i)) & " "
            End If

            If smbiosdata(i) < 32 Or smbiosdata(i) > 127 Then
                rt &= "."
            Else
                rt &= Chr(smbiosdata(i))
            End If
            x += 1

            If x = 16 Then
                x = 0
                data &= output & rt & vbCrLf
                output = ""
                rt = ""
            End If

        Next
        If x <> 0 Then
            ' Pads a short last line with three spaces per missing byte so its ASCII column lines
            ' up. Example: 20 bytes leave 4 on the last line, which is padded by 36 spaces.
            data &= output & Space((16 - x) * 3) & rt & vbCrLf
        End If


    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        ' Show opens the about box modelessly, so the main window stays usable.
        AboutBox1.Show()
    End Sub
End Class
