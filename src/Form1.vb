' Opens a binary map file, reads its tag index into parallel arrays, finds the first tag whose
' class is "scnr", and follows pointers from it to a table of 16-byte collision vertices and to a
' list of mesh blocks. The open handler must run first. It fills bytearray, calls loadtagsfast,
' then sets tstart/tend and the per-mesh offset arrays. Every later handler reads those values,
' reopens the same file through open.FileName and reads or writes floats at those positions.
' Coordinates are edited as list box text of the form "x = value" and written back by position.
' The string helpers convert between hex, binary and float bit text, and resignmap stores an XOR
' checksum of the file.
Imports System.IO
Imports System.Math
Public Class Form1

    ''' <summary>
    ''' Its FileName is the path every handler reopens. It stays empty until a file is chosen, which
    ''' the indices toggle checks before doing anything.
    ''' </summary>
    Dim open As New OpenFileDialog

#Region "Load offset vars"
    '''''''''''''''''''''''''
    ''' variables to get the offsets from
    ''' '''''''''''''''''''' '
    Dim TagID(), TagOffset(), TagMetaSize() As Double
    ''' <summary>
    ''' Parallel to TagID, TagOffset, TagMetaSize and tagnames, all indexed by the entry's position
    ''' in the tag index. TagTag holds the four characters decoded from each entry's first word.
    ''' </summary>
    Dim TagTag() As String
    ''' <summary>
    ''' One name per index entry, read back to back from the name table. Each name keeps its
    ''' terminating Chr(0).
    ''' </summary>
    Dim tagnames() As String
    ''' <summary>
    ''' RealTagOff is the file offset of the first 16-byte index entry, and endtagoff is one byte
    ''' past the last entry.
    ''' </summary>
    Dim RealTagOff, endtagoff As Long
    ''' <summary>
    ''' tagcount is read only to skip the 12-byte records that sit ahead of the index. realtagcount
    ''' sizes the tag arrays.
    ''' </summary>
    Dim tagcount, realtagcount As Long
    ''
    Dim bytearray() As Byte
    ''' <summary>
    ''' Index of the "scnr" entry. If no entry matches, it keeps its previous value (0 on the first
    ''' load), so that entry's offset is used.
    ''' </summary>
    Dim pos As Long  'just incase u wanna use it latter
    '''''''''''''''''''''''''''''''''''''''''''''''

    Dim secmagic As Long
#End Region

#Region "Carts Vars and Functions to fill them"
    '''''''''''''''''''''''''''''''''''''
    ''Arrays to store stuff for carts
    '''''''''''''''''''''''''''''''''''
    Dim SBSPMeshOffs(), SBSPMeshSize() As Long
    ''' <summary>
    ''' Per mesh, the start of the index data and of the vertex data. They are found by scanning
    ''' each mesh block (SBSPMeshOffs/SBSPMeshSize) for marker words.
    ''' </summary>
    Dim SBSPVertOff(), SBSPIndiOff() As Long
    ''' <summary>
    ''' Byte lengths, each measured from the word after one marker to the next marker.
    ''' </summary>
    Dim SBSPVertSiz(), SBSPIndiSiz() As Long

    ''' <summary>
    ''' Mesh count read at seco+172. The tables built from it have upper bound sbspmeshcount, while
    ''' the list and export loops stop at sbspmeshcount-1.
    ''' </summary>
    Dim sbspmeshcount As Long
    ''' <summary>
    ''' Chooses which per-mesh table ListBox1, ListBox2 and the save handler use: False for vertex
    ''' data, True for index data.
    ''' </summary>
    Dim indie As Boolean = False

    ''' <summary>
    ''' tstart/tend bound the 16-byte collision vertex records. tstart2/tend2 bound a second table
    ''' of 12-byte records. tdata is the offset, relative to seco, of the block holding their counts
    ''' and pointers.
    ''' </summary>
    Dim tdata, tstart, tend, tstart2, tend2 As Long
#End Region

#Region "Conver to bin val function"
    '''''''''''''''''''''''''''''''''''''''''
    ''' Convert to bin val
    '''''''''''''''''''''''''''''''''''''''
    Function ConvertToBin(ByVal tText) As String
        Dim result As String
        ' Val parses the text, Hex gives uppercase hex digits, and HexToBin expands each digit to
        ' four bits. For example "10" becomes "A", then "1010"; "3" gives "0011". The result
        ' therefore carries leading zeros up to a multiple of four bits.
        result = HexToBin(Hex(Val(tText)))
        Return result
    End Function

    ''' <summary>
    ''' Builds a 32-bit float bit pattern as eight hex digits using only string operations: sign
    ''' bit, exponent plus 127 as the next bits, then 23 mantissa bits. For 10.5 the result is 0
    ''' 10000010 0101000… grouped into hex, "41280000".
    ''' </summary>
    Function ConvertToFloat(ByVal TheVal) As String
        ' This function returns the 32 bit binary format
        ' Converts a string value like .5 and 12.3 into
        ' the 32 bit binary format.
        Dim Sign As Long, fText, Exponent, LoopCounter, sDec, FinalNum, Temp, bX1, bX2, bX3, bX4, bX5, bX6, bX7, bX8, bText, bText2
        ' The comparison is numeric even though TheVal is untyped, so "-2.5" counts as negative
        ' before the sign is stripped as text.
        If TheVal < 0 Then
            ' Remove the negative sign
            TheVal = Replace(TheVal, "-", "")
            Sign = 1
        Else
            Sign = 0
        End If

        If InStr(TheVal, ".") Then
            ' If we have a decimal in the value,
            ' we will need to split it
            ' into two parts so we can work with
            ' the whole number and the decimal part.
            ' The decimal part, we will convert to a 
            ' binary by adding the Hex numbers in
            ' reverse and looking at the int 2^ part
            ' of the Hex number to tell us which number
            ' is a 1. For examlple 10 = 1010, so which
            ' numbers do we add to get 10? 8 and 2. 
            ' Since Hex(4) is a zero, we place a zero
            ' there, but for 8 and 2 (respectively 1 and 3)
            ' we plaec a 1 in those positions.

            ' Time to split the value by the decimal place
            Dim spl()
            spl = Split(TheVal, ".")
            ' The whole number part
            fText = spl(0)
            ' The decimal part
            sDec = spl(1)

            Temp = "0." & sDec
            Dim hnum
            Dim counter
            bText = ""
            counter = 0
            bText2 = ""
            ' Create the binary value

            Do
                counter = counter + 1
                ' The integer part of Temp*16 is the next hex digit of the fraction. For .5,
                ' 0.5*16 = 8 has no decimal point, so "1000" is appended and the loop ends. For .3
                ' the product 4.8 gives digit 4, and 0.8 carries on.
                hnum = Temp * 16
                If InStr(hnum, ".") Then
                    Dim spit
                    spit = Split(hnum, ".")
                    bText = bText & spit(0)
                    bText2 = bText2 & ConvertToBin(spit(0))
                    Temp = "0." & spit(1)

                Else
                    bText = bText & hnum
                    bText2 = bText2 & ConvertToBin(hnum)
                    Exit Do
                End If
                ' Caps the fraction at eight hex digits, 32 binary digits, for fractions that
                ' never terminate.
                If counter > 7 Then Exit Do
            Loop
            sDec = bText2

        Else
            ' For numbers that don't have decimals
            fText = TheVal
            sDec = "0"
        End If

        ' Get the binary value for the whole number
        Dim bin As Object
        bin = ConvertToBin(fText)

        Dim loopy As Long
        LoopCounter = 0

        ' ConvertToBin pads to whole nibbles, so this counts the leading zeros that must be
        ' dropped before the exponent is read. For "1010" nothing is dropped; for "0011" two are
        ' dropped.
        For loopy = 1 To Len(bin)
            ' This loop counts the nuber of zeros on the left
            Dim lf As Object
            lf = Strings.Right(Strings.Left(bin, loopy), 1)

            If lf = "0" Then
                LoopCounter = LoopCounter + 1
            Else
                Exit For
            End If

        Next

        ' Get rid of the extra zeros on the left
        bin = Strings.Right(bin, Len(bin) - LoopCounter)

        ' Set up the exponent
        Dim ex
        ex = bin & "." & sDec

        ' The binary digits are read as a decimal number, so the scientific exponent equals the
        ' number of bits left of the point minus one. For 10.5, "1010.1000" formats as "1.01E+03",
        ' giving an exponent of 3.
        Exponent = Format(ex, "Scientific")

        ' Only a "+" exponent is kept. A form with "E-" (values below 1) takes the else branch and
        ' uses 0.
        If InStr(Exponent, "+") Then
            ' Since we have a plus sign, remove it
            ' and the exponent by splitting the string and
            ' getting the last bit of it.
            Dim pp
            pp = Split(Exponent, "+")
            Exponent = pp(1)
        Else
            Exponent = 0
        End If

        ' Add 127 to the exponent to get the last 8 bits
        Dim fByte
        ' With an exponent of "03" the late-bound addition gives 130, whose bits are "10000010".
        fByte = ConvertToBin(Exponent + 127)

        ' The next step is to get the mantissas
        ' So move the decimal place to the right
        ' and remove it from the mantissa part.
        bin = Replace(ex, ".", "")
        ' The leading 1 is implicit in the float format, so it is removed before the 23 mantissa
        ' bits are taken. For 10.5, "10101000" becomes "0101000", padded with zeros to 23 bits.
        If Strings.Left(bin, 1) = "1" Then bin = Strings.Right(bin, Len(bin) - 1)
        Dim m3, fint
        m3 = Strings.Left(bin & "000000000000000000000000", 23)
        fint = Sign & fByte & m3

        ' Each line takes the next four bits of the 32-bit string (bits 1-4, 5-8 and so on) and
        ' turns them into one hex digit.
        bX1 = BinToHex(Strings.Right(Strings.Left(fint, 4), 4))
        bX2 = BinToHex(Strings.Right(Strings.Left(fint, 8), 4))
        bX3 = BinToHex(Strings.Right(Strings.Left(fint, 12), 4))
        bX4 = BinToHex(Strings.Right(Strings.Left(fint, 16), 4))
        bX5 = BinToHex(Strings.Right(Strings.Left(fint, 20), 4))
        bX6 = BinToHex(Strings.Right(Strings.Left(fint, 24), 4))
        bX7 = BinToHex(Strings.Right(Strings.Left(fint, 28), 4))
        bX8 = BinToHex(Strings.Right(Strings.Left(fint, 32), 4))

        FinalNum = bX1 & bX2 & bX3 & bX4 & bX5 & bX6 & bX7 & bX8

        Return FinalNum
        ' This last bit breaks it up into 8 parts so we can convert each
        ' part to hex. We have to convert to hex in sets of 4 bits, giving
        ' us a total of 8 character total for the hex value.

    End Function

    ''' <summary>
    ''' Maps exactly one four-character group of '0'/'1' to a hex digit. Any other text matches no
    ''' case and returns Nothing.
    ''' </summary>
    Function BinToHex(ByVal bin) As String
        Dim parm1, theBinHex
        theBinHex = bin
        Select Case theBinHex
            Case "0000"
                parm1 = "0"
            Case "0001"
                parm1 = "1"
            Case "0010"
                parm1 = "2"
            Case "0011"
                parm1 = "3"
            Case "0100"
                parm1 = "4"
            Case "0101"
                parm1 = "5"
            Case "0110"
                parm1 = "6"
            Case "0111"
                parm1 = "7"
            Case "1000"
                parm1 = "8"
            Case "1001"
                parm1 = "9"
            Case "1010"
                parm1 = "A"
            Case "1011"
                parm1 = "B"
            Case "1100"
                parm1 = "C"
            Case "1101"
                parm1 = "D"
            Case "1110"
                parm1 = "E"
            Case "1111"
                parm1 = "F"
        End Select

        ' Return the Hex number
        Return parm1
    End Function

    ''' <summary>
    ''' Appends four bits per hex digit in order, so "2F" gives "00101111". Lowercase letters and
    ''' other characters match no case and add nothing. Empty input returns Nothing, because finaly
    ''' is never assigned.
    ''' </summary>
    Function HexToBin(ByVal hexy As String) As String
        Dim hx, finaly

        For loopy As Long = 1 To Len(hexy)
            hx = Mid(hexy, loopy, 1)
            Select Case hx
                Case "0"
                    finaly = finaly + "0000"
                Case "1"
                    finaly = finaly + "0001"
                Case "2"
                    finaly = finaly + "0010"
                Case "3"
                    finaly = finaly + "0011"
                Case "4"
                    finaly = finaly + "0100"
                Case "5"
                    finaly = finaly + "0101"
                Case "6"
                    finaly = finaly + "0110"
                Case "7"
                    finaly = finaly + "0111"
                Case "8"
                    finaly = finaly + "1000"
                Case "9"
                    finaly = finaly + "1001"
                Case "A"
                    finaly = finaly + "1010"
                Case "B"
                    finaly = finaly + "1011"
                Case "C"
                    finaly = finaly + "1100"
                Case "D"
                    finaly = finaly + "1101"
                Case "E"
                    finaly = finaly + "1110"
                Case "F"
                    finaly = finaly + "1111"
            End Select
        Next
        Return finaly

    End Function
#End Region

#Region "OFfset load + extra functions"
    Private Function HexToDec(ByVal HexStr As String) As Double
        Dim Temp As Double
        ' Val reads the "&H" prefix as a hex literal, so "00000010" gives 16. Load4Hex depends on
        ' this for every pointer it reads.
        Temp = Val("&H" & HexStr)
        Return Temp
    End Function

    ''' <summary>
    ''' Accumulates digits from right to left, multiplying the place value by 16 each step. For
    ''' "1F": 15*1 + 1*16 = 31. Any character that is not a hex digit makes the whole result 0, and
    ''' an empty string also gives 0.
    ''' </summary>
    Function HexToDec2(ByVal HexStr As String) As Double
        Dim lTemp As String
        Dim dValue As Double
        Dim iPos As Integer
        Dim dBaseVal As Double

        dBaseVal = 1 'start with units 
        dValue = 0
        For iPos = Len(HexStr) To 1 Step -1
            lTemp = Mid(HexStr, iPos, 1)
            If lTemp >= "0" And lTemp <= "9" Then
                'if the digit is in number range 0-9, 
                'take value from there, and multiply by current value of base 
                dValue = dValue + Val(lTemp) * dBaseVal
            ElseIf lTemp >= "A" And lTemp <= "F" Then
                'if digit is a letter from A to F, look 
                'from value of "A"(which is 10) and add that to running 
                'value. Since A represents 10 decimal, but we want to 
                'start from 0, we subtract 65(=Asc("A")) and add 10. 
                dValue = dValue + (Asc(lTemp) - Asc("A") + 10) * dBaseVal
            ElseIf lTemp >= "a" And lTemp <= "f" Then
                'same thing with lowercase 
                dValue = dValue + (Asc(lTemp) - Asc("a") + 10) * dBaseVal
            Else
                'if char read is not a hex char, there's no reason to 
                'keep going so we'll break out of the loop. 
                HexToDec2 = 0
                Exit Function
            End If
            dBaseVal = dBaseVal * 16 'for hex, value has to be 16 thimes larger
        Next iPos
        HexToDec2 = dValue

    End Function

    Private Function Endian(ByVal hexttext As String) As String
        ' Left-pads to eight digits ("ABC" becomes "00000ABC"). Longer input keeps only its last
        ' eight digits.
        hexttext = Strings.Right("0000000" & hexttext, 8)
        Dim tmpstr2 As String = ""
        For i As Long = 1 To 4
            ' Reversing each two-digit pair, then reversing the whole string, swaps the byte
            ' order. "12345678" builds "21436587", which reverses to "78563412".
            tmpstr2 = tmpstr2 & StrReverse(Strings.Right(Strings.Left(hexttext, i * 2), 2))
        Next
        Endian = StrReverse(tmpstr2)

    End Function

    ''' <summary>
    ''' Reads a little-endian 32-bit value from bytearray. The bytes at offset+3 down to offset+0
    ''' form the hex text, so the bytes 10 00 00 00 give "00000010", which is 16. An offset within
    ''' three bytes of the array's end raises an index error.
    ''' </summary>
    Private Function Load4Hex(ByRef offset As Double) As Double
        Dim offseta As Object = Hex(bytearray(offset + 0))
        Dim offsetb As Object = Hex(bytearray(offset + 1))
        Dim offsetc As Object = Hex(bytearray(offset + 2))
        Dim offsetd As Object = Hex(bytearray(offset + 3))
        ' Hex of a byte below 16 is a single digit. Padding keeps each byte at two digits so the
        ' eight-digit concatenation lines up: byte 5 becomes "05".
        If Len(offseta) = 1 Then offseta = "0" + offseta
        If Len(offsetb) = 1 Then offsetb = "0" + offsetb
        If Len(offsetc) = 1 Then offsetc = "0" + offsetc
        If Len(offsetd) = 1 Then offsetd = "0" + offsetd

        Dim returny As Double = HexToDec(offsetd + offsetc + offsetb + offseta)
        Return returny
    End Function

    Private Function load1string(ByVal offset As Long) As String
        ' A zero byte gives Hex "0", which sHexDecode turns into Chr(0). That is the terminator
        ' loadtagsfast compares against.
        Dim returny As String = Hex(bytearray(offset))
        returny = sHexDecode(returny)
        Return returny
    End Function

    ''' <summary>
    ''' Reads the header words at 16, 20 and 708, derives the index position and the pointer base
    ''' (secmagic), then fills the five tag arrays. It must run after bytearray is loaded and before
    ''' anything reads TagTag or TagOffset.
    ''' </summary>
    Private Sub loadtagsfast()
        Dim countstringlast As Long = 0
        Dim stringy As String

        Dim stringycount As Double = 0

        ' The word at 16 is used as the file offset of the index header. Count and pointer fields
        ' are read relative to it.
        Dim tagdatacount As Long = Load4Hex(16)
        Dim tagnametableoff As Long = Load4Hex(708)

        Dim firstnameoff As Object = Load4Hex(16) + 32    ' where the first thing starts at (always the same) "80" == 32
        Dim qaid As Object = Load4Hex(tagdatacount) - firstnameoff
        Dim sporioffset As Object = Load4Hex(20) + tagdatacount
        Dim qadata As Object = Load4Hex(tagdatacount + 8) - qaid
        ' Of these intermediate values, only qameta is kept. It is stored as secmagic and
        ' subtracted from stored pointers to get file positions: here for each tag's offset, and
        ' in the open handler for the scnr pointer.
        Dim qameta As Object = Load4Hex(qadata + 8) - sporioffset

        Dim thesignature As String = "00"
        ' Decoding "00" gives Chr(0), the byte that ends each name in the name table.
        Dim filler As String = sHexDecode(thesignature)

        secmagic = qameta

        tagcount = Load4Hex(tagdatacount + 4)

        ' The index entries follow a 32-byte header and tagcount 12-byte records. With the header
        ' at 4096 and a tagcount of 10, entries start at 4096 + 32 + 120 = 4248.
        RealTagOff = tagdatacount + 32 + (tagcount * 12)
        realtagcount = Load4Hex(tagdatacount + 24)

        ''''''' end of this tag
        endtagoff = RealTagOff + (realtagcount * 16)

        ' ReDim takes an upper bound, so count-1 gives exactly realtagcount elements. A count of 0
        ' gives an empty array.
        ReDim TagTag(realtagcount - 1)
        ReDim TagID(realtagcount - 1)
        ReDim TagOffset(realtagcount - 1)
        ReDim TagMetaSize(realtagcount - 1)
        ReDim tagnames(realtagcount - 1)

        ' Each 16-byte entry holds the class word at +0, the ID at +4, the stored pointer at +8
        ' and the size at +12.
        For TagBlock As Long = RealTagOff To endtagoff - 1 Step 16

            ' stringy must differ from the terminator before the Do Until test. Otherwise the
            ' Chr(0) left from the previous name would end the loop before any byte is read.
            stringy = "dont skip the fucking do until"
            ' The number is rebuilt as hex text and decoded two digits at a time. The most
            ' significant byte, which is the last byte in the file, becomes the first character.
            Dim tag As Object = sHexDecode(Hex(Load4Hex(TagBlock + 0)))
            ' Converts the stored pointer to a file position using the base computed above.
            Dim offset As Object = Load4Hex(TagBlock + 8) - qameta
            Dim metasize As Object = Load4Hex(TagBlock + 12)
            Dim ID As Object = Load4Hex(TagBlock + 4)
            Dim storageystring As String = ""

            ' stringycount is never reset, so each entry takes the next name after the previous
            ' terminator. Names are matched to entries purely by order.
            Do Until stringy = filler
                stringy = load1string(tagnametableoff + (stringycount))
                storageystring = storageystring & stringy
                stringycount += 1
            Loop
            TagTag(countstringlast) = tag
            TagID(countstringlast) = ID
            tagnames(countstringlast) = storageystring
            TagOffset(countstringlast) = offset
            TagMetaSize(countstringlast) = metasize
            storageystring = ""
            countstringlast += 1

        Next TagBlock
    End Sub
#End Region

    Private Function sHexEncode(ByRef sData As String) As String
        ' Must pass in a string, it will be read
        ' as individual characters (each 1 byte)
        ' returned will be a hexidecimal representation
        ' of each character.  "ABC" would be returned as
        ' 414243 which is how characters are represended
        ' in hex.  41 hex = 65 dec = A, etc.

        Dim nI As Short
        Dim sHold As String
        Dim sBuffer As String

        ' Each character becomes its Asc code in hex, padded to two digits, so a character code of
        ' 10 gives "0A". Empty input leaves sBuffer as Nothing.
        For nI = 1 To Len(sData)
            sHold = Hex(Asc(Mid(sData, nI, 1)))
            If Len(sHold) = 1 Then sHold = "0" & sHold
            sBuffer = sBuffer & sHold
        Next

        sHexEncode = sBuffer
    End Function

    Private Function sHexDecode(ByRef sData As String) As String
        ' Must pass in a string of hex characters (even lengths only)
        ' returned will be a character representation of the hex
        ' "414243" would be returned as "ABC" because Hex 41 = Dec 65 = Char "A", etc..
        ' Each character is read as two bytes.

        Dim nI As Short
        Dim sHold As String
        Dim sBuffer As String

        For nI = 1 To Len(sData) Step 2
            ' Reads two hex digits per character. An odd-length string decodes its last single
            ' digit alone, which is how a one-digit Hex of a byte below 16 still decodes.
            sHold = Chr(CInt("&H" & Mid(sData, nI, 2)))
            sBuffer = sBuffer & sHold
        Next

        sHexDecode = sBuffer
    End Function

#Region "LOAD CARTS#####################################################################################################"

    ''' <summary>
    ''' Runs the whole load. It reads the file into bytearray, indexes the tags, finds the scnr tag,
    ''' follows its pointers to the collision table and the mesh list, fills ListBox3 with collision
    ''' coordinates, and scans each mesh block for its index and vertex ranges. It then calls loady.
    ''' </summary>
    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        If Not open.ShowDialog = DialogResult.Cancel Then
            ' The array is replaced by the ReadBytes result a few lines later, so this sizing only
            ' matters if that read fails.
            ReDim bytearray(FileLen(open.FileName) - 1)

            Using reader As New BinaryReader(New FileStream(open.FileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            reader.BaseStream.Seek(0, SeekOrigin.Begin)
            '' set all the byte array = the stuff in the file
            bytearray = reader.ReadBytes(FileLen(open.FileName))
            '''' load the tag offsets
            loadtagsfast()

            For xx As Long = 0 To realtagcount - 1
                If TagTag(xx) = "scnr" Then
                    pos = xx
                    Exit For
                End If
            Next
            '
            '' find where the data is  
            '
            Dim TagData, rawtableoffset, seco, spco, tagdataroot As Object

            ' The word at offset 532 into the scnr tag is a stored pointer. After subtracting
            ' secmagic it locates three words: seco at +0, spco at +4 and rawtableoffset at +8.
            reader.BaseStream.Seek((TagOffset(pos) + 532), SeekOrigin.Begin)
            TagData = reader.ReadInt32() - secmagic  ''change secmagic back to addressoff for all maps
            reader.BaseStream.Seek((TagData), SeekOrigin.Begin)
            seco = reader.ReadInt32()
            reader.BaseStream.Seek((TagData + 4), SeekOrigin.Begin)
            spco = reader.ReadInt32
            reader.BaseStream.Seek((TagData + 8), SeekOrigin.Begin)
            rawtableoffset = reader.ReadInt32
            reader.BaseStream.Seek((seco + 172), SeekOrigin.Begin) ''just incase random shit is needed
            sbspmeshcount = reader.ReadInt32
            reader.BaseStream.Seek((seco + 176), SeekOrigin.Begin) ''just incase random shit is needed
            ' This pointer and the ones from seco+tdata below are rebased by subtracting
            ' rawtableoffset and are then relative to seco, so seco is added back before they are
            ' used as file positions.
            tagdataroot = reader.ReadInt32 - rawtableoffset
            tdata = Load4Hex(seco + 40) - rawtableoffset
            ' For example, with seco 1000, a stored pointer of 5000 and a rawtableoffset of 4000,
            ' tstart = 1000 + 1000 = 2000.
            tstart = Load4Hex(seco + tdata + 60) - rawtableoffset
            tstart = tstart + seco
            ' The end is the start plus count times 16 bytes. The loops over this range step 16,
            ' one record per vertex with x, y and z first, and stop before tend.
            tend = tstart + (Load4Hex(seco + tdata + 56) * 16)  'vert count x 16 (float amounts = poitns)

            ' The second table uses the pointer at +52 and the count at +48, with 12-byte records.
            tstart2 = Load4Hex(seco + tdata + 52) - rawtableoffset
            tstart2 = tstart2 + seco
            tend2 = tstart2 + (Load4Hex(seco + tdata + 48) * 12)

            ''''Draw verticies
            ListBox3.Items.Clear()
            ' Adds three items per record in the order x, y, z. The collision save reads ListBox3
            ' back three items at a time in that same order, so the two must stay in step.
            For timber As Long = tstart To tend - 1 Step 16
                reader.BaseStream.Seek(timber + 0, SeekOrigin.Begin)
                ListBox3.Items.Add("x = " & reader.ReadSingle)
                reader.BaseStream.Seek(timber + 4, SeekOrigin.Begin)
                ListBox3.Items.Add("y = " & reader.ReadSingle)
                reader.BaseStream.Seek(timber + 8, SeekOrigin.Begin)
                ListBox3.Items.Add("z = " & reader.ReadSingle)
            Next
            '// ok so now u kno how to get the vert info + all that other shit, u just have to laod ur first stuff in a listbox or something
            ReDim SBSPMeshOffs(sbspmeshcount)
            ' These tables have upper bound sbspmeshcount, one more element than the mesh count.
            ' The loop below fills every slot.
            ReDim SBSPMeshSize(sbspmeshcount)
            ReDim SBSPVertOff(sbspmeshcount)
            ReDim SBSPIndiOff(sbspmeshcount)
            ReDim SBSPVertSiz(sbspmeshcount)
            ReDim SBSPIndiSiz(sbspmeshcount)
            Dim ae As Long = 0
            ' Mesh entries sit 176 bytes apart from tagdataroot+seco. Each entry gives a block
            ' start at +40 and a block size at +44. The inclusive bound visits sbspmeshcount+1
            ' entries, matching the table size.
            For index As Long = 0 To (sbspmeshcount * 176) Step 176
                Dim offc As Object = Load4Hex(tagdataroot + seco + index + 40)
                Dim offcd As Object = Load4Hex(tagdataroot + seco + index + 44)
                ' A Load4Hex result whose text starts with "-" is replaced by a signed 32-bit read
                ' of the same four bytes from the stream.
                If Strings.Left(offcd, 1) = "-" Then
                    reader.BaseStream.Seek(tagdataroot + seco + index + 44, SeekOrigin.Begin)
                    offcd = reader.ReadInt32
                End If
                If Strings.Left(offc, 1) = "-" Then
                    reader.BaseStream.Seek(tagdataroot + seco + index + 40, SeekOrigin.Begin)
                    offc = reader.ReadInt32
                End If
                SBSPMeshOffs(ae) = offc
                SBSPMeshSize(ae) = offcd

                ae = ae + 1
            Next

            For o As Long = 0 To sbspmeshcount
                ' A Dim without an initializer inside a loop keeps its value from the previous
                ' pass, so markers carries over between meshes and has to be zeroed at the bottom of
                ' the loop.
                Dim markers As Long
                ' Steps through the block one aligned 4-byte word at a time.
                For xx As Long = SBSPMeshOffs(o) To (SBSPMeshOffs(o) + SBSPMeshSize(o)) - 5 Step 4
                    Dim word As Double = Load4Hex(xx)
                    ' Counts matches of the marker word. The data starts just after the 3rd match
                    ' and ends at the 4th for indices; the 7th and 8th do the same for vertices.
                    ' With matches at 100, 200, 300 and 400, IndiOff is 304 and IndiSiz is 96.
                    ' Blocks with fewer matches keep 0 in those slots.
                    If word = 1920168547 Then
                        markers = markers + 1
                        If markers = 3 Then
                            SBSPIndiOff(o) = xx + 4
                        ElseIf markers = 4 Then
                            SBSPIndiSiz(o) = xx - SBSPIndiOff(o)
                        ElseIf markers = 7 Then
                            SBSPVertOff(o) = xx + 4
                        ElseIf markers = 8 Then
                            SBSPVertSiz(o) = xx - SBSPVertOff(o)
                        End If
                    End If
                Next
                markers = 0
            Next
            ' Must come after the scan so the listed offsets are filled in.
            loady()
            ' The Using block disposes the reader again on exit.
            reader.BaseStream.Close()
            reader.Close()
            End Using
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Lists one line per mesh, 0 to sbspmeshcount-1, so a list position equals the mesh index. The
    ''' selection handler and the save handler both rely on this.
    ''' </summary>
    Private Sub loady()
        ListBox1.Items.Clear()
        For ie = 0 To sbspmeshcount - 1
            If indie = False Then ListBox1.Items.Add("root vertice - " & SBSPVertOff(ie))
            If indie = True Then ListBox1.Items.Add("root indicie - " & SBSPIndiOff(ie))
        Next

    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        ' Returns when nothing is selected, because SelectedItem is then Nothing.
        If ListBox1.SelectedItem = "" Then Exit Sub
        ListBox2.Items.Clear()

        Dim reader As New BinaryReader(New FileStream(open.FileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
        Dim firstsbspmesh As Long

        ' IndexOf finds the first item with the same text. If two meshes show the same offset
        ' (both 0, for example), the earlier mesh is used.
        Dim pp As Long = ListBox1.Items.IndexOf(ListBox1.SelectedItem)
        Dim size As Long
        If indie = False Then firstsbspmesh = SBSPVertOff(pp) : size = SBSPVertSiz(pp)
        If indie = True Then firstsbspmesh = SBSPIndiOff(pp) : size = SBSPIndiSiz(pp)
        ListBox2.Items.Clear()
        ' Reads 12-byte records as three floats in x, y, z order, whichever table indie selects.
        ' The save handler consumes ListBox2 in the same triplets.
        For o = firstsbspmesh To firstsbspmesh + size - 1 Step 12
            reader.BaseStream.Seek(o + 0, SeekOrigin.Begin)
            ListBox2.Items.Add("x = " & reader.ReadSingle)
            reader.BaseStream.Seek(o + 4, SeekOrigin.Begin)
            ListBox2.Items.Add("y = " & reader.ReadSingle)
            reader.BaseStream.Seek(o + 8, SeekOrigin.Begin)
            ListBox2.Items.Add("z = " & reader.ReadSingle)
        Next
        reader.BaseStream.Close()
        reader.Close()
    End Sub

    ''' <summary>
    ''' The menu text itself records the current mode. Each click flips both the text and indie,
    ''' then rebuilds ListBox1.
    ''' </summary>
    Private Sub DisplayIndiciesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisplayIndiciesToolStripMenuItem.Click
        If open.FileName = "" Then Exit Sub
        If DisplayIndiciesToolStripMenuItem.Text = "Display Indicies" Then
            DisplayIndiciesToolStripMenuItem.Text = "Display Vertices"
            indie = True
            loady()
        ElseIf DisplayIndiciesToolStripMenuItem.Text = "Display Vertices" Then
            DisplayIndiciesToolStripMenuItem.Text = "Display Indicies"
            indie = False
            loady()
        End If
    End Sub

#Region "Button2"
    ''' <summary>
    ''' For each selected item in the visible list, replaces everything after the four-character "x
    ''' = " prefix with TextBox1's text. Nothing is written to the file until the list is saved.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If ListBox3.Visible = False Then
            For slope As Long = 0 To ListBox2.Items.Count - 1
                If ListBox2.GetSelected(slope) Then
                    ListBox2.Items(slope) = Strings.Left(ListBox2.Items(slope), 4) + TextBox1.Text
                End If
            Next
        End If
        If ListBox3.Visible = True Then
            For hope As Long = 0 To ListBox3.Items.Count - 1
                If ListBox3.GetSelected(hope) Then
                    ListBox3.Items(hope) = Strings.Left(ListBox3.Items(hope), 4) + TextBox1.Text
                End If
            Next
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Writes the visible list's values back to the file at the positions they were read from.
    ''' ListBox2 goes to the selected mesh's 12-byte records; ListBox3 goes to the 16-byte collision
    ''' records and is then reloaded from the file.
    ''' </summary>
    Private Sub SaveListToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveListToolStripMenuItem.Click
        If ListBox3.Visible = False Then
            If ListBox1.SelectedItem = "" Then Exit Sub
            Using writer As New BinaryWriter(New FileStream(open.FileName, FileMode.Open, FileAccess.Write, FileShare.ReadWrite))
            Dim firstsbspmesh As Long
            Dim indexlook As Long
            Dim size As Long
            Dim pp As Long = ListBox1.Items.IndexOf(ListBox1.SelectedItem)
            If indie = False Then firstsbspmesh = SBSPVertOff(pp) : size = SBSPVertSiz(pp)
            If indie = True Then firstsbspmesh = SBSPIndiOff(pp) : size = SBSPIndiSiz(pp)
            indexlook = 0

            ' Each record consumes three list items: indexlook is x, +1 is y and +2 is z. Dropping
            ' the four-character prefix leaves text like "2.5", which the assignment to Single
            ' parses. Text that is not numeric raises a conversion error partway through the
            ' writes.
            For Purple As Long = firstsbspmesh To firstsbspmesh + size - 1 Step 12
                Dim q1, q2, q3 As Single
                q1 = Strings.Right(ListBox2.Items(indexlook + 2), Len(ListBox2.Items(indexlook + 2).ToString) - 4)
                writer.BaseStream.Seek(Purple + 8, SeekOrigin.Begin)
                writer.Write(q1)
                q2 = Strings.Right(ListBox2.Items(indexlook + 1), Len(ListBox2.Items(indexlook + 1)) - 4)
                writer.BaseStream.Seek(Purple + 4, SeekOrigin.Begin)
                writer.Write(q2)
                q3 = Strings.Right(ListBox2.Items(indexlook), Len(ListBox2.Items(indexlook)) - 4)
                writer.BaseStream.Seek(Purple + 0, SeekOrigin.Begin)
                writer.Write(q3)
                indexlook = indexlook + 3
            Next

            writer.BaseStream.Close()
            writer.Close()
            End Using
        End If

        If ListBox3.Visible = True Then
            Using writer As New BinaryWriter(New FileStream(open.FileName, FileMode.Open, FileAccess.Write, FileShare.ReadWrite))
            Dim indexlook As Long

            indexlook = 0

            ' Same triplet scheme as above, with a 16-byte stride. Only the first 12 bytes of each
            ' record are rewritten.
            For Purple As Long = tstart To tend - 1 Step 16
                Dim q1, q2, q3 As Single
                q1 = Strings.Right(ListBox3.Items(indexlook + 2), Len(ListBox3.Items(indexlook + 2).ToString) - 4)  ''get z value
                writer.BaseStream.Seek(Purple + 8, SeekOrigin.Begin)
                writer.Write(q1)
                q2 = Strings.Right(ListBox3.Items(indexlook + 1), Len(ListBox3.Items(indexlook + 1)) - 4)
                writer.BaseStream.Seek(Purple + 4, SeekOrigin.Begin)
                writer.Write(q2)
                q3 = Strings.Right(ListBox3.Items(indexlook), Len(ListBox3.Items(indexlook)) - 4)
                writer.BaseStream.Seek(Purple + 0, SeekOrigin.Begin)
                writer.Write(q3)
                indexlook = indexlook + 3
            Next
            writer.BaseStream.Close()
            writer.Close()
            End Using


            ' Rereads the records so the list shows the values as they are now stored in the file.
            Dim reader As New BinaryReader(New FileStream(open.FileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            ListBox3.Items.Clear()
            For o = tstart To tend - 1 Step 16
                reader.BaseStream.Seek(o + 0, SeekOrigin.Begin)
                ListBox3.Items.Add("x = " & reader.ReadSingle)
                reader.BaseStream.Seek(o + 4, SeekOrigin.Begin)
                ListBox3.Items.Add("y = " & reader.ReadSingle)
                reader.BaseStream.Seek(o + 8, SeekOrigin.Begin)
                ListBox3.Items.Add("z = " & reader.ReadSingle)
            Next
            reader.BaseStream.Close()
            reader.Close()
        End If

    End Sub

    ''' <summary>
    ''' XORs every 32-bit word from 0x800 onward and writes the result at 0x2D0. For words 1, 2 and
    ''' 3 the result is 1 xor 2 xor 3 = 0. ReadInt32 advances the reader 4 bytes per pass, and the
    ''' loop counter only sets how many words are read. Separate read and write streams are opened
    ''' on the same file.
    ''' </summary>
    Private Sub resignmap(ByVal path As String)
        Dim reader As New BinaryReader(New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
        Dim writer As New BinaryWriter(New FileStream(path, FileMode.Open, FileAccess.Write, FileShare.ReadWrite))
        Dim newsig As Integer = 0
        reader.BaseStream.Seek(&H800, SeekOrigin.Begin)
        For s As Integer = &H800 To reader.BaseStream.Length - 4 Step 4
            newsig = newsig Xor reader.ReadInt32
        Next
        writer.BaseStream.Seek(&H2D0, SeekOrigin.Begin)
        writer.Write(newsig)
        reader.BaseStream.Close()
        writer.BaseStream.Close()
        reader.Close()
        writer.Close()
        MessageBox.Show("Done. New signature is " + Hex(newsig))
    End Sub

    Private Sub ResignToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResignToolStripMenuItem.Click
        ' Works on whichever file the last open dialog chose.
        resignmap(open.FileName)
    End Sub

    ''' <summary>
    ''' Switches to the collision view. The title shows tstart only once meshes have been listed,
    ''' which means a file has been loaded.
    ''' </summary>
    Private Sub VerticesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VerticesToolStripMenuItem.Click
        ListBox3.Visible = True
        ListBox1.Visible = False
        FindInCollisionToolStripMenuItem.Visible = True
        texty.Visible = True
        Button8.Visible = True
        Button7.Visible = False
        Button9.Visible = False
        If ListBox1.Items.Count >= 1 Then
            Me.Text = "Sbsp Editor - By Talravex " & "/" & "Collision offset = " & tstart & " " & "\"
        End If
    End Sub

    ''' <summary>
    ''' Switches back to the mesh view and its buttons, and resets the title.
    ''' </summary>
    Private Sub ModelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModelToolStripMenuItem.Click
        ListBox3.Visible = False
        ListBox1.Visible = True
        FindInCollisionToolStripMenuItem.Visible = False
        texty.Visible = False
        Button7.Visible = True
        Button8.Visible = False
        Button9.Visible = True
        Me.Text = "Sbsp Editor - By Talravex"
    End Sub

#Region "change stuff button"
    ''' <summary>
    ''' Unlike the per-axis buttons, this replaces the value of every item in the visible list,
    ''' selected or not, and of every axis.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If ListBox3.Visible = False Then
            For slope As Long = 0 To ListBox2.Items.Count - 1
                ListBox2.Items(slope) = Strings.Left(ListBox2.Items(slope), 4) + TextBox1.Text
            Next
        End If
        If ListBox3.Visible = True Then
            For hope As Long = 0 To ListBox3.Items.Count - 1
                ListBox3.Items(hope) = Strings.Left(ListBox3.Items(hope), 4) + TextBox1.Text
            Next
        End If
    End Sub

    ''' <summary>
    ''' Only selected items whose text starts with "z" are changed. Button4 and Button3 below do the
    ''' same for y and x.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If ListBox3.Visible = False Then
            For slope As Long = 0 To ListBox2.Items.Count - 1
                If ListBox2.GetSelected(slope) = True Then
                    If Strings.Left(ListBox2.Items(slope), 1) = "z" Then
                        ListBox2.Items(slope) = Strings.Left(ListBox2.Items(slope), 4) + TextBox1.Text
                    End If
                End If
            Next
        End If
        If ListBox3.Visible = True Then
            For hope As Long = 0 To ListBox3.Items.Count - 1
                If ListBox3.GetSelected(hope) = True Then
                    If Strings.Left(ListBox3.Items(hope), 1) = "z" Then
                        ListBox3.Items(hope) = Strings.Left(ListBox3.Items(hope), 4) + TextBox1.Text
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If ListBox3.Visible = False Then
            For slope As Long = 0 To ListBox2.Items.Count - 1
                If ListBox2.GetSelected(slope) = True Then
                    If Strings.Left(ListBox2.Items(slope), 1) = "y" Then
                        ListBox2.Items(slope) = Strings.Left(ListBox2.Items(slope), 4) + TextBox1.Text
                    End If
                End If
            Next
        End If
        If ListBox3.Visible = True Then
            For hope As Long = 0 To ListBox3.Items.Count - 1
                If ListBox3.GetSelected(hope) = True Then
                    If Strings.Left(ListBox3.Items(hope), 1) = "y" Then
                        ListBox3.Items(hope) = Strings.Left(ListBox3.Items(hope), 4) + TextBox1.Text
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If ListBox3.Visible = False Then
            For slope As Long = 0 To ListBox2.Items.Count - 1
                If ListBox2.GetSelected(slope) = True Then
                    If Strings.Left(ListBox2.Items(slope), 1) = "x" Then
                        ListBox2.Items(slope) = Strings.Left(ListBox2.Items(slope), 4) + TextBox1.Text
                    End If
                End If
            Next
        End If
        If ListBox3.Visible = True Then
            For hope As Long = 0 To ListBox3.Items.Count - 1
                If ListBox3.GetSelected(hope) = True Then
                    If Strings.Left(ListBox3.Items(hope), 1) = "x" Then
                        ListBox3.Items(hope) = Strings.Left(ListBox3.Items(hope), 4) + TextBox1.Text
                    End If
                End If
            Next
        End If
    End Sub


#End Region

    Private Sub FindInCollisionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindInCollisionToolStripMenuItem.Click
        ' FindString selects the first item that starts with the typed text, such as "x = 1". When
        ' nothing matches it returns -1, which clears the selection.
        ListBox3.SelectedIndex = ListBox3.FindString(texty.Text)
    End Sub

    ''' <summary>
    ''' After confirmation, writes TextBox1's number as the z of every vertex in each mesh whose
    ''' vertex offset is not 0. When CheckBox1 is checked it also does this for every collision
    ''' record. Empty or negative input becomes 1 first.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim resp1 As MsgBoxResult
        resp1 = MsgBox("You sure u want to flatten? Theres no going back.", MsgBoxStyle.YesNo)
        If resp1 = MsgBoxResult.No Then
            Exit Sub
        End If
        Using writer As New BinaryWriter(New FileStream(open.FileName, FileMode.Open, FileAccess.Write, FileShare.ReadWrite))
        If TextBox1.Text = "" Then TextBox1.Text = 1
        If TextBox1.Text < 0 Then TextBox1.Text = 1

        ' Text that is not numeric fails here, after the file is already open for writing but
        ' before any write.
        Dim ZZ As Single = CSng(TextBox1.Text)
        Dim firstsbspmesh As Long
        Dim size, ii As Long
        For ie As Long = 0 To sbspmeshcount - 1
            If SBSPVertOff(ie) <> 0 Then
                firstsbspmesh = SBSPVertOff(ie) : size = SBSPVertSiz(ie)
                For ii = firstsbspmesh To firstsbspmesh + size - 1 Step 12
                    writer.BaseStream.Seek(ii + 8, SeekOrigin.Begin)
                    writer.Write(ZZ)
                Next
            End If
        Next
        If CheckBox1.Checked = True Then
            For iie = tstart To tend - 1 Step 16
                writer.BaseStream.Seek(iie + 8, SeekOrigin.Begin)
                writer.Write(ZZ)
            Next
        End If
        writer.BaseStream.Close()
        writer.Close()
        End Using
        MsgBox("Map Flattened.")
    End Sub

    ''' <summary>
    ''' Exports each mesh to its own OBJ file: "v x y z" lines from the vertex data, then "f a b c"
    ''' lines from the index data. A chosen name "map" gives "map0.obj", "map1.obj" and so on in the
    ''' same folder.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim savefile As New SaveFileDialog
        Dim aa As String = "v "
        Dim ab As String = "f "
        Dim ac As String = " "
        If Not savefile.ShowDialog = DialogResult.Cancel Then
            Dim mapreader As New BinaryReader(New FileStream(open.FileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            Dim ee, ef As String
            ' ee is the part after the last backslash and ef is the rest of the path. The two are
            ' joined again around the mesh number.
            ee = Strings.Right(savefile.FileName, Len(savefile.FileName) - InStrRev(savefile.FileName, "\"))
            ef = Replace(savefile.FileName, ee, "")
            For ig As Long = 0 To sbspmeshcount - 1
                Dim ei As String
                ei = ef + ee + ig.ToString + ".obj"
                Dim writer2 As StreamWriter
                writer2 = New StreamWriter(ei)

                Dim blockoff As Long = SBSPVertOff(ig)
                Dim blocksize As Long = SBSPVertSiz(ig)

                For xx As Long = blockoff To blockoff + blocksize - 1 Step 12
                    mapreader.BaseStream.Seek(xx + 0, SeekOrigin.Begin)
                    Dim a, b, c As String
                    a = mapreader.ReadSingle
                    mapreader.BaseStream.Seek(xx + 4, SeekOrigin.Begin)
                    b = mapreader.ReadSingle
                    mapreader.BaseStream.Seek(xx + 8, SeekOrigin.Begin)
                    c = mapreader.ReadSingle

                    writer2.WriteLine(aa + a + ac + b + ac + c)
                Next
                ' A face index above the vertex count, SBSPVertSiz/12, is skipped. For example, a
                ' size of 1200 bytes allows indices up to 100.
                Dim maxamount As Long = SBSPVertSiz(ig) / 12
                blockoff = SBSPIndiOff(ig)
                blocksize = SBSPIndiSiz(ig)
                ' Each triangle is three 16-bit indices (6 bytes). OBJ face indices start at 1, so
                ' 1 is added to each: stored 0, 1, 2 become "1 2 3".
                For xx As Long = blockoff To (blockoff + blocksize) - 1 Step 6
                    mapreader.BaseStream.Seek(xx + 0, SeekOrigin.Begin)
                    Dim a, b, c As String
                    a = CStr(mapreader.ReadInt16 + 1)

                    mapreader.BaseStream.Seek(xx + 2, SeekOrigin.Begin)
                    b = CStr(mapreader.ReadInt16 + 1)

                    mapreader.BaseStream.Seek(xx + 4, SeekOrigin.Begin)
                    c = CStr(mapreader.ReadInt16 + 1)

                    ' Triangles with any two corners equal are skipped. The three tests between
                    ' them cover every pair.
                    If a = b Or a = c Then Continue For
                    If b = a Or b = c Then Continue For
                    If c = a Or c = b Then Continue For
                    If CDbl(a) > maxamount Then Continue For
                    If CDbl(b) > maxamount Then Continue For
                    If CDbl(c) > maxamount Then Continue For

                    writer2.WriteLine(ab + a + ac + b + ac + c)
                Next

                writer2.Close()

            Next
            mapreader.Close()
            MsgBox("Done", , "Done")
        End If

    End Sub

    ''' <summary>
    ''' Writes only the collision vertices, as "v" lines, to a single file named after the chosen
    ''' name with ".obj" added. No faces are written.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Dim aa As String = "v "
        Dim ac As String = " "
        Dim savefile As New SaveFileDialog
        If Not savefile.ShowDialog = DialogResult.Cancel Then
            Dim mapreader As New BinaryReader(New FileStream(open.FileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            Dim ee, ef, path As String
            ee = Strings.Right(savefile.FileName, Len(savefile.FileName) - InStrRev(savefile.FileName, "\"))
            ef = Replace(savefile.FileName, ee, "")
            path = ef + ee + ".obj"
            Dim objwriter As New StreamWriter(path)
            For xx As Long = tstart To tend - 1 Step 16
                mapreader.BaseStream.Seek(xx + 0, SeekOrigin.Begin)
                Dim a, b, c As String
                a = mapreader.ReadSingle
                mapreader.BaseStream.Seek(xx + 4, SeekOrigin.Begin)
                b = mapreader.ReadSingle
                mapreader.BaseStream.Seek(xx + 8, SeekOrigin.Begin)
                c = mapreader.ReadSingle
                objwriter.WriteLine(aa + a + ac + b + ac + c)
            Next
            objwriter.Close()
            mapreader.Close()
        End If
    End Sub

    ''' <summary>
    ''' Reads back files named as the mesh export writes them. The chosen file name minus its last
    ''' five characters is the base, so picking "map0.obj" gives "map", and then "map0.obj",
    ''' "map1.obj"… are opened. This assumes a one-digit index on the chosen file.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Dim openobj As New OpenFileDialog
        If Not openobj.ShowDialog = DialogResult.Cancel Then
            Dim mapwriter As New BinaryWriter(New FileStream(open.FileName, FileMode.Open, FileAccess.Write, FileShare.ReadWrite))
            Dim bigdir As String
            bigdir = Strings.Left(openobj.FileName, Len(openobj.FileName) - 5)
            For ig As Long = 0 To sbspmeshcount - 1
                Dim ei As String
                ei = bigdir + ig.ToString + ".obj"
                Dim objreader As StreamReader
                objreader = New StreamReader(ei)

                Dim blockoff As Long = SBSPVertOff(ig)
                Dim blocksize As Long = SBSPVertSiz(ig)
                Dim fields() As Object
                For xx As Long = blockoff To blockoff + blocksize - 1 Step 12

                    ' Each 12-byte vertex record consumes one line. A line whose first field is
                    ' not "v" leaves that record unchanged and still moves on to the next record.
                    ' Fields must be separated by single spaces.
                    fields = Split(objreader.ReadLine, " ")
                    If fields(0) <> "v" Then Continue For
                    Dim x, y, z As Single
                    x = fields(1)
                    y = fields(2)
                    z = fields(3)

                    mapwriter.BaseStream.Seek(xx + 0, SeekOrigin.Begin)
                    mapwriter.Write(x)
                    mapwriter.BaseStream.Seek(xx + 4, SeekOrigin.Begin)
                    mapwriter.Write(y)
                    mapwriter.BaseStream.Seek(xx + 8, SeekOrigin.Begin)
                    mapwriter.Write(z)
                Next
                objreader.Close()
            Next
            mapwriter.BaseStream.Close()
            mapwriter.Close()
            MsgBox("Done", , "Done")

        End If
    End Sub

    ''' <summary>
    ''' After confirmation, sets x, y and z to 0 for every mesh vertex with a nonzero offset and for
    ''' every collision record. The TextBox1 checks only normalise the text; the value written is
    ''' always 0.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Dim resp1 As MsgBoxResult
        resp1 = MsgBox("You sure u want to remove the bsp? Theres no going back.", MsgBoxStyle.YesNo)
        If resp1 = MsgBoxResult.No Then
            Exit Sub
        End If
        Using writer As New BinaryWriter(New FileStream(open.FileName, FileMode.Open, FileAccess.Write, FileShare.ReadWrite))
        If TextBox1.Text = "" Then TextBox1.Text = 1
        If TextBox1.Text < 0 Then TextBox1.Text = 1

        Dim ZZ As Single = 0
        Dim firstsbspmesh As Long
        Dim size, ii As Long
        For ie As Long = 0 To sbspmeshcount - 1
            If SBSPVertOff(ie) <> 0 Then
                firstsbspmesh = SBSPVertOff(ie) : size = SBSPVertSiz(ie)
                For ii = firstsbspmesh To firstsbspmesh + size - 1 Step 12
                    writer.BaseStream.Seek(ii + 0, SeekOrigin.Begin)
                    writer.Write(ZZ)
                    writer.BaseStream.Seek(ii + 4, SeekOrigin.Begin)
                    writer.Write(ZZ)
                    writer.BaseStream.Seek(ii + 8, SeekOrigin.Begin)
                    writer.Write(ZZ)
                Next
            End If
        Next

        For iie = tstart To tend - 1 Step 16
            writer.BaseStream.Seek(iie + 0, SeekOrigin.Begin)
            writer.Write(ZZ)
            writer.BaseStream.Seek(iie + 4, SeekOrigin.Begin)
            writer.Write(ZZ)
            writer.BaseStream.Seek(iie + 8, SeekOrigin.Begin)
            writer.Write(ZZ)
        Next
        writer.BaseStream.Close()
        writer.Close()
        End Using
        MsgBox("Bsp Removed.")
    End Sub

    ''' <summary>
    ''' Copies only the lines that start with "v " from a chosen OBJ file into a new file, dropping
    ''' faces and everything else.
    ''' </summary>
    Private Sub ObjFixerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjFixerToolStripMenuItem.Click
        ' This local dialog hides the form's open field, so the map path is left untouched.
        Dim open As New OpenFileDialog
        Dim save As New SaveFileDialog

        If open.ShowDialog = DialogResult.Cancel Then
            Exit Sub
        End If

        If save.ShowDialog = DialogResult.Cancel Then
            Exit Sub
        End If

        Dim reader As New StreamReader(open.FileName)
        Dim writer As New StreamWriter(save.FileName)

        Dim lastcount As Long
        ' ReadLine returns Nothing at the end of the stream, and comparing to Nothing also matches
        ' empty lines. Reading stops after ten such lines in a row, and any other line resets the
        ' count.
        Do Until lastcount = 10
            Dim lone As String = reader.ReadLine

            If Strings.Left(lone, 2) <> "v " Then
                'do nothing
            Else
                writer.WriteLine(lone)

            End If

            If lone = Nothing Then
                lastcount = lastcount + 1
            Else
                lastcount = 0
            End If

        Loop

        reader.Close()
        writer.Close()

    End Sub
End Class
