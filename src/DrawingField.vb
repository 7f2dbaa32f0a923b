' Keeps a 128 × 128 grid of DrawingDot objects and a compact list of up to 512 DrawingSoshi placed
' on it, and paints both onto a bitmap shown in a PictureBox. Wires are stored per dot;
' GetSaveData packs each wired dot into one connection byte relative to a rectangle, and LoadData,
' Paste and LoadFromText unpack those bytes at an offset, so a selection can go through a binary
' or text file and back. AddSoshi and KillSoshi keep Soshis free of gaps and mark the dots each
' soshi covers through CanOccupy and Occupy, which use the same footprint for each kind. Before
' simulation, SetToField runs Setsuzoku, then SetDnum, then PutOnSimField, because each step reads
' the numbers the one before it writes.
Imports System.Runtime.Serialization.Formatters.Binary
Public Class DrawingField
    ''' <summary>
    ''' One saved wired dot, with X and Y relative to the saved rectangle. CI holds one bit per
    ''' neighbour direction: 128 is (0,-1), then clockwise 64 (1,-1), 32 (1,0), 16 (1,1), 8 (0,1), 4
    ''' (-1,1), 2 (-1,0) and 1 (-1,-1). GetSaveData writes these bits and the loaders and
    ''' DrawSaveData read them.
    ''' </summary>
    <Serializable()> Structure DP 'DrawingPoint
        Dim X As Byte
        Dim Y As Byte
        Dim CI As Byte
        Dim isKouten As Boolean
    End Structure
    ''' <summary>
    ''' One saved soshi. It holds its anchor relative to the saved rectangle, its guisoshi kind (one
    ''' of the S constants, not a Sim code) and its label text.
    ''' </summary>
    <Serializable()> Structure DS 'DrawingSoshi
        Dim X As Byte
        Dim Y As Byte
        Dim guisoshi As Byte
        <VBFixedString(4)> Dim Text As String
    End Structure
    ''' <summary>
    ''' Width and Height are ex - sx and ey - sy, so they are one less than the number of cells
    ''' covered; DrawSaveData reads 0 as 127. A rectangle with no wired dot leaves DPs as Nothing,
    ''' and a rectangle with no soshi anchor leaves DSs as Nothing.
    ''' </summary>
    <Serializable()> Structure SaveData
        Dim DPs() As DP
        Dim DSs() As DS
        Dim Width As Byte
        Dim Height As Byte
    End Structure
    '復元を許可する型だけを通します。
    Private Class SaveDataBinder
        Inherits System.Runtime.Serialization.SerializationBinder
        ''' <summary>
        ''' BinaryFormatter asks the binder to resolve every type named in the stream. Only
        ''' SaveData, DP, DS, their arrays, String and primitive types are returned. Type.GetType is
        ''' called with throwOnError False, so an unknown name gives Nothing and reaches the throw
        ''' as well. The SerializationException ends Deserialize, and the catch in LoadFromBinary
        ''' turns it into a message box and an empty result.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            Dim t As Type = Type.GetType(typeName & ", " & assemblyName, False)
            If t IsNot Nothing AndAlso (t Is GetType(SaveData) OrElse t Is GetType(DP) OrElse t Is GetType(DS) OrElse t Is GetType(DP()) OrElse t Is GetType(DS()) OrElse t Is GetType(String) OrElse t.IsPrimitive) Then
                Return t
            End If
            Throw New System.Runtime.Serialization.SerializationException("Unexpected type: " & typeName)
        End Function
    End Class
    ''' <summary>
    ''' These are the guisoshi kind codes passed to AddSoshi, kept in DrawingSoshi.guisoshi and
    ''' written to saves. Sim turns them into the simulator codes 0 to 10, 253 and 254 that Draw and
    ''' GetSoshiImage use. The trailing digits are the offset from 100, not the Sim code: SJKN is 7
    ''' here, but Sim gives 5.
    ''' </summary>
    Const SIN As Byte = 100 '0
    Const SOUT As Byte = 101 '1
    Const SAND As Byte = 102 '2
    Const SOR As Byte = 103 '3
    Const SNAN As Byte = 104 '4
    Const SNOR As Byte = 105 '5
    Const SNOT As Byte = 106 '6
    Const SJKN As Byte = 107 '7
    Const SJKP As Byte = 108 '8
    Const SDFN As Byte = 109 '9
    Const SDFP As Byte = 110 'A
    Const STFN As Byte = 111 'B
    Const STFP As Byte = 112 'C

    Const SIMU As Byte = 202

    ''' <summary>
    ''' Draw calls Invalidate on this box after it redraws DImage.
    ''' </summary>
    Public pbox As PictureBox
    ''' <summary>
    ''' Draw paints into this image; it is the bitmap handed to New.
    ''' </summary>
    Public DImage As Image
    ''' <summary>
    ''' A 1280 × 1280 copy of the starting image, which is 128 dots at 10 pixels each as in
    ''' GetPicPoint. Each Draw first copies it over DImage, so wires and soshi drawn earlier are
    ''' wiped before the redraw.
    ''' </summary>
    Public FImage As Image
    ''' <summary>
    ''' Indexed as (x, y), 0 to 127 on both axes; New and Reset fill every cell, so no entry is
    ''' Nothing afterwards.
    ''' </summary>
    Public Dots(127, 127) As DrawingDot
    ''' <summary>
    ''' Only the first SoshiCount slots are live. AddSoshi appends and KillSoshi shifts the tail
    ''' down, so the live slots never have gaps; slots past the count may still hold old objects,
    ''' and every loop stops at SoshiCount - 1.
    ''' </summary>
    Public Soshis(511) As DrawingSoshi
    Dim SoshiCount As Short
    ''' <summary>
    ''' Starts as the text of the current time; writelog appends a line to it for each call.
    ''' </summary>
    Dim log As String = Now
    Public LastDot As DrawingDot

    ''' <summary>
    ''' AddSoshi does nothing while this is True.
    ''' </summary>
    Dim putting As Boolean = False
    ''' <summary>
    ''' mstp and stp are set by MarkStartPoint; Draw paints STP.GIF at stp only while mstp is True.
    ''' </summary>
    Dim mstp As Boolean = False
    Dim stp As Point

    ''' <summary>
    ''' Builds a fresh DrawingDot for every cell and empties the soshi list by setting the count to
    ''' 0; the old Soshis slots are then ignored because every loop stops at the count.
    ''' </summary>
    Public Sub Reset()
        For i As Byte = 0 To 127
            For I2 As Byte = 0 To 127
                Dots(i, I2) = New DrawingDot(i, I2, Me)
            Next
        Next
        SoshiCount = 0
    End Sub
    ''' <summary>
    ''' Calls DisconnectTo on all nine offsets, (0,0) included, for each wired dot in the inclusive
    ''' rectangle (sx, sy) to (ex, ey). Dots without wires are skipped. After that every soshi is
    ''' removed, whether or not its anchor lies in the rectangle.
    ''' </summary>
    Public Sub Replase(ByVal sx As Byte, ByVal sy As Byte, ByVal ex As Byte, ByVal ey As Byte)
        For i As Short = sx To ex
            For i2 As Short = sy To ey
                If Dots(i, i2).CNDCount > 0 Then
                    For i3 As SByte = -1 To 1
                        For i4 As SByte = -1 To 1
                            Dots(i, i2).DisconnectTo(i3, i4)
                        Next
                    Next
                End If
            Next
        Next
        ' KillSoshi moves every later element down one slot, so the first slot is cleared until
        ' none is left.
        Do While SoshiCount > 0
            KillSoshi(0)
        Loop
    End Sub
    '選択描画領域を指定する位置の配列として取得します。
    Public Function GetSaveData(ByVal sx As UShort, ByVal sy As UShort, ByVal ex As UShort, ByVal ey As UShort) As SaveData
        GetSaveData = New SaveData
        ' For example, sx = 10 and ex = 20 give Width 10, even though the rectangle is 11 cells
        ' wide.
        GetSaveData.Width = ex - sx
        GetSaveData.Height = ey - sy
        Dim CSN As Integer
        Dim DPN As Integer
        For i As Integer = sx To ex
            For i2 As Integer = sy To ey
                ' Only dots with at least one connection are saved, so a kouten flag on a dot with
                ' no wires is not kept.
                If Dots(i, i2).CNDCount > 0 Then DPN += 1
            Next
        Next
        If 0 < DPN Then
            ReDim GetSaveData.DPs(DPN - 1)
            For i As Integer = sx To ex
                For i2 As Integer = sy To ey
                    If Dots(i, i2).CNDCount > 0 Then
                        ' Coordinates are stored relative to the rectangle: a dot at (12, 7) with
                        ' sx = 10 and sy = 5 becomes (2, 2).
                        GetSaveData.DPs(CSN).X = Dots(i, i2).X - sx
                        GetSaveData.DPs(CSN).Y = Dots(i, i2).Y - sy
                        GetSaveData.DPs(CSN).isKouten = Dots(i, i2).isKouten
                        ' CI starts at 0 in each new DP, and each direction adds its own bit. A
                        ' dot wired to the right (1,0) and downward (0,1) gets CI = 32 + 8 = 40.
                        If Dots(i, i2).isConnectedTo(0, -1) Then GetSaveData.DPs(CSN).CI += 128
                        If Dots(i, i2).isConnectedTo(1, -1) Then GetSaveData.DPs(CSN).CI += 64
                        If Dots(i, i2).isConnectedTo(1, 0) Then GetSaveData.DPs(CSN).CI += 32
                        If Dots(i, i2).isConnectedTo(1, 1) Then GetSaveData.DPs(CSN).CI += 16
                        If Dots(i, i2).isConnectedTo(0, 1) Then GetSaveData.DPs(CSN).CI += 8
                        If Dots(i, i2).isConnectedTo(-1, 1) Then GetSaveData.DPs(CSN).CI += 4
                        If Dots(i, i2).isConnectedTo(-1, 0) Then GetSaveData.DPs(CSN).CI += 2
                        If Dots(i, i2).isConnectedTo(-1, -1) Then GetSaveData.DPs(CSN).CI += 1
                        CSN += 1
                    End If
                Next
            Next
        End If

        Dim CSN2 As Integer
        For i As Short = 0 To SoshiCount - 1
            ' A soshi is chosen by its anchor alone, so one whose footprint runs outside the
            ' rectangle is still saved if its anchor lies inside.
            If sx <= Soshis(i).X And Soshis(i).X <= ex And sy <= Soshis(i).Y And Soshis(i).Y <= ey Then
                CSN2 += 1
            End If
        Next
        ' CSN is reused as the fill index for DSs, so it has to go back to 0 here.
        CSN = 0
        If 0 < CSN2 Then
            ReDim GetSaveData.DSs(CSN2 - 1)
            For i As Short = 0 To SoshiCount - 1
                If sx <= Soshis(i).X And Soshis(i).X <= ex And sy <= Soshis(i).Y And Soshis(i).Y <= ey Then
                    GetSaveData.DSs(CSN).X = Soshis(i).X - sx
                    GetSaveData.DSs(CSN).Y = Soshis(i).Y - sy
                    GetSaveData.DSs(CSN).guisoshi = Soshis(i).guisoshi
                    GetSaveData.DSs(CSN).Text = Soshis(i).Text
                    CSN += 1
                End If
            Next
        End If
    End Function
    '指定した座標の位置から描画領域に素子・導線をロードします。
    Public Sub LoadData(ByVal path As String, ByVal x As Integer, ByVal y As Integer)
        ' LoadFromBinary returns Nothing on any failure, and for a Structure that is the default
        ' SaveData with both arrays Nothing, so both blocks below are skipped and nothing is
        ' placed.
        Dim SD As SaveData = LoadFromBinary(path)
        If SD.DPs IsNot Nothing Then
            ' The first pass makes every connection of the block. The second pass calls SetKouten
            ' only after all of those wires are in place.
            For Each DP As DP In SD.DPs
                Dim X2 As Integer = DP.X + x
                Dim Y2 As Integer = DP.Y + y
                ' The offsets in the file are unsigned, so X2 and Y2 are at least x and y. Only
                ' the upper bound of the grid is tested here.
                If X2 < 128 And Y2 < 128 Then
                    Dim CI As Byte = DP.CI
                    ' Decodes CI from the high bit down, taking off each bit as it is used. For CI
                    ' = 40: 40 is below 128 and 64, at least 32, so the right wire is made and 8
                    ' is left; 8 is below 16, at least 8, so the down wire is made and 0 is left.
                    If CI >= 128 Then Dots(X2, Y2).ConnectTo(0, -1) : CI -= 128
                    If CI >= 64 Then Dots(X2, Y2).ConnectTo(1, -1) : CI -= 64
                    If CI >= 32 Then Dots(X2, Y2).ConnectTo(1, 0) : CI -= 32
                    If CI >= 16 Then Dots(X2, Y2).ConnectTo(1, 1) : CI -= 16
                    If CI >= 8 Then Dots(X2, Y2).ConnectTo(0, 1) : CI -= 8
                    If CI >= 4 Then Dots(X2, Y2).ConnectTo(-1, 1) : CI -= 4
                    If CI >= 2 Then Dots(X2, Y2).ConnectTo(-1, 0) : CI -= 2
                    If CI >= 1 Then Dots(X2, Y2).ConnectTo(-1, -1) : CI -= 1
                End If
            Next
            For Each DP As DP In SD.DPs
                Dim X2 As Integer = DP.X + x
                Dim Y2 As Integer = DP.Y + y
                If X2 < 128 And Y2 < 128 Then
                    If DP.isKouten Then
                        Dots(X2, Y2).SetKouten()
                    End If
                End If
            Next
        End If

        If SD.DSs IsNot Nothing Then
            For Each DS As DS In SD.DSs
                Dim X2 As Integer = DS.X + x
                Dim Y2 As Integer = DS.Y + y
                ' Anchors must be below 120, the same bound CanOccupy sets. AddSoshi still calls
                ' CanOccupy, so a soshi that would overlap existing ones is dropped without
                ' notice.
                If X2 < 120 And Y2 < 120 Then
                    AddSoshi(DS.guisoshi, New Point(X2, Y2), DS.Text)
                End If
            Next
        End If
    End Sub
    '指定した座標の位置に素子・導線配列をペーストします。
    Public Sub Paste(ByVal sd As SaveData, ByVal x As Integer, ByVal y As Integer)
        ' Does the same as LoadData, but on data already in memory, such as a GetSaveData result.
        ' It also tests for 0 and above, so a negative offset drops the dots and soshi that would
        ' fall left of or above the grid.
        If sd.DPs IsNot Nothing Then
            For Each DP As DP In sd.DPs
                Dim X2 As Integer = DP.X + x
                Dim Y2 As Integer = DP.Y + y
                ' Connections are made for every dot first, and kouten flags are set in a second
                ' pass, in the same order as LoadData.
                If X2 < 128 And Y2 < 128 And 0 <= X2 And 0 <= Y2 Then
                    Dim CI As Byte = DP.CI
                    If CI >= 128 Then Dots(X2, Y2).ConnectTo(0, -1) : CI -= 128
                    If CI >= 64 Then Dots(X2, Y2).ConnectTo(1, -1) : CI -= 64
                    If CI >= 32 Then Dots(X2, Y2).ConnectTo(1, 0) : CI -= 32
                    If CI >= 16 Then Dots(X2, Y2).ConnectTo(1, 1) : CI -= 16
                    If CI >= 8 Then Dots(X2, Y2).ConnectTo(0, 1) : CI -= 8
                    If CI >= 4 Then Dots(X2, Y2).ConnectTo(-1, 1) : CI -= 4
                    If CI >= 2 Then Dots(X2, Y2).ConnectTo(-1, 0) : CI -= 2
                    If CI >= 1 Then Dots(X2, Y2).ConnectTo(-1, -1) : CI -= 1
                End If
            Next
            For Each DP As DP In sd.DPs
                Dim X2 As Integer = DP.X + x
                Dim Y2 As Integer = DP.Y + y
                If X2 < 128 And Y2 < 128 And 0 <= X2 And 0 <= Y2 Then
                    If DP.isKouten Then
                        Dots(X2, Y2).SetKouten()
                    End If
                End If
            Next
        End If

        If sd.DSs IsNot Nothing Then
            For Each DS As DS In sd.DSs
                Dim X2 As Integer = DS.X + x
                Dim Y2 As Integer = DS.Y + y
                ' The bound of 120 matches CanOccupy, so a soshi is refused here before CanOccupy
                ' would refuse it anyway.
                If X2 < 120 And Y2 < 120 And 0 <= X2 And 0 <= Y2 Then
                    AddSoshi(DS.guisoshi, New Point(X2, Y2), DS.Text)
                End If
            Next
        End If
    End Sub
    'オブジェクトをファイルにシリアル化します。
    Public Sub SaveToBinary(ByVal obj As Object, ByVal path As String, Optional ByRef form As Form = Nothing)
        ' While the object is written, the optional form's title shows a suffix, and the saved
        ' title is put back afterwards. FileMode.Create overwrites an existing file.
        Dim bf As BinaryFormatter
        Dim Temp As String = ""
        If form IsNot Nothing Then
            Temp = form.Text
            form.Text += "　書き込み中..."
        End If
        Dim fs1 As New System.IO.FileStream(path, IO.FileMode.Create, IO.FileAccess.Write)
        bf = New BinaryFormatter()
        bf.Serialize(fs1, obj)
        fs1.Close()
        If form IsNot Nothing Then form.Text = Temp
    End Sub
    'Readableな形式で保存します。
    Public Sub SaveToText(ByVal sv As SaveData, ByVal path As String)
        ' Layout: the DP count, then four lines per DP (X, Y, CI, isKouten); then the DS count and
        ' four lines per DS (X, Y, guisoshi, Text). A missing array writes a count of 0 and no
        ' entries. WriteLine writes Booleans as #TRUE# or #FALSE# and puts strings in quotes,
        ' which LoadFromText depends on.
        Dim FN As Integer = FreeFile()
        FileOpen(FN, path, OpenMode.Output)
        If sv.DPs Is Nothing Then
            WriteLine(FN, 0)
        Else
            WriteLine(FN, sv.DPs.Length)
            For Each DP As DP In sv.DPs
                WriteLine(FN, DP.X)
                WriteLine(FN, DP.Y)
                WriteLine(FN, DP.CI)
                WriteLine(FN, DP.isKouten)
            Next
        End If
        If sv.DSs Is Nothing Then
            WriteLine(FN, 0)
        Else
            WriteLine(FN, sv.DSs.Length)
            For Each DS As DS In sv.DSs
                WriteLine(FN, DS.X)
                WriteLine(FN, DS.Y)
                WriteLine(FN, DS.guisoshi)
                WriteLine(FN, DS.Text)
            Next
        End If
        FileClose(FN)
    End Sub
    'テキストフォーマットで保存されたオブジェクトを読み込みます。
    Public Function LoadFromText(ByVal path As String, ByVal x As Integer, ByVal y As Integer) As SaveData
        ' Reads the layout that SaveToText writes, places the content at (x, y) as LoadData does,
        ' and also returns the data it read.
        LoadFromText = New SaveData
        ' Both arrays start with one default element, so they are never Nothing. When a count is
        ' 0, a DP at (0,0) with CI 0 and no kouten stays and connects nothing, and a DS with
        ' guisoshi 0 stays, which AddSoshi rejects.
        ReDim LoadFromText.DPs(0)
        ReDim LoadFromText.DSs(0)
        Dim LendDP, LendDS As Integer
        Dim FN As Integer = FreeFile()
        FileOpen(FN, path, OpenMode.Input)
        ' The count line is converted to Integer on assignment; text that is not a number throws
        ' here, and nothing catches it in this method.
        LendDP = LineInput(FN)
        If 0 < LendDP Then
            ReDim LoadFromText.DPs(LendDP - 1)
            For Ii As Integer = 0 To LendDP - 1
                LoadFromText.DPs(Ii).X = CInt(LineInput(FN))
                LoadFromText.DPs(Ii).Y = CInt(LineInput(FN))
                LoadFromText.DPs(Ii).CI = CInt(LineInput(FN))
                ' Only a line equal to #TRUE#, as WriteLine writes True, sets the flag; any other
                ' text reads as False.
                LoadFromText.DPs(Ii).isKouten = LineInput(FN) = "#TRUE#"
            Next
        End If
        LendDS = LineInput(FN)
        If 0 < LendDS Then
            ReDim LoadFromText.DSs(LendDS - 1)
            For Ii As Integer = 0 To LendDS - 1
                LoadFromText.DSs(Ii).X = CInt(LineInput(FN))
                LoadFromText.DSs(Ii).Y = CInt(LineInput(FN))
                LoadFromText.DSs(Ii).guisoshi = CInt(LineInput(FN))
                ' Input takes the text back out of the quotes that WriteLine put around it.
                Input(FN, LoadFromText.DSs(Ii).Text)
            Next
        End If
        FileClose(FN)


        If LoadFromText.DPs IsNot Nothing Then
            For Each DP As DP In LoadFromText.DPs
                Dim X2 As Integer = DP.X + x
                Dim Y2 As Integer = DP.Y + y
                ' Placement follows LoadData: wires first, kouten flags in a second pass, soshi
                ' anchors below 120. Like LoadData, it tests only the upper bounds.
                If X2 < 128 And Y2 < 128 Then
                    Dim CI As Byte = DP.CI
                    If CI >= 128 Then Dots(X2, Y2).ConnectTo(0, -1) : CI -= 128
                    If CI >= 64 Then Dots(X2, Y2).ConnectTo(1, -1) : CI -= 64
                    If CI >= 32 Then Dots(X2, Y2).ConnectTo(1, 0) : CI -= 32
                    If CI >= 16 Then Dots(X2, Y2).ConnectTo(1, 1) : CI -= 16
                    If CI >= 8 Then Dots(X2, Y2).ConnectTo(0, 1) : CI -= 8
                    If CI >= 4 Then Dots(X2, Y2).ConnectTo(-1, 1) : CI -= 4
                    If CI >= 2 Then Dots(X2, Y2).ConnectTo(-1, 0) : CI -= 2
                    If CI >= 1 Then Dots(X2, Y2).ConnectTo(-1, -1) : CI -= 1
                End If
            Next
            For Each DP As DP In LoadFromText.DPs
                Dim X2 As Integer = DP.X + x
                Dim Y2 As Integer = DP.Y + y
                If X2 < 128 And Y2 < 128 Then
                    If DP.isKouten Then
                        Dots(X2, Y2).SetKouten()
                    End If
                End If
            Next
        End If

        If LoadFromText.DSs IsNot Nothing Then
            For Each DS As DS In LoadFromText.DSs
                Dim X2 As Integer = DS.X + x
                Dim Y2 As Integer = DS.Y + y
                If X2 < 120 And Y2 < 120 Then
                    AddSoshi(DS.guisoshi, New Point(X2, Y2), DS.Text)
                End If
            Next
        End If
    End Function
    'ファイルからオブジェクトを復元します。
    'Optional引数formに書式を確認するためのFormを指定すると、
    'ファイルを開く書式かどうかを判別できます。書式でない場合はNothingを返します。
    Public Function LoadFromBinary(ByVal path As String, Optional ByRef form As Form = Nothing) As SaveData
        Dim Temp As String = ""
        Dim fs2 As System.IO.FileStream = Nothing
        Try
            If form IsNot Nothing Then
                Temp = form.Text
                form.Text += "　読み込み中..."
            End If
            fs2 = New System.IO.FileStream(path, IO.FileMode.Open)
            Dim bf As New BinaryFormatter()
            bf.Binder = New SaveDataBinder()
            ' The deserialised root is converted to SaveData on assignment. A stream whose root is
            ' a permitted but different type, such as a String, throws here and goes to the catch.
            Dim obj As SaveData = bf.Deserialize(fs2)
            fs2.Close()
            If form IsNot Nothing Then form.Text = Temp
            Return obj
        Catch ex As Exception
            ' The file and the title are given back on this path too.
            If fs2 IsNot Nothing Then fs2.Close()
            If form IsNot Nothing Then form.Text = Temp
            MsgBox("FileOpenError:" & vbCrLf & ex.ToString)
            ' For a Structure this gives the default SaveData: both arrays Nothing and Width and
            ' Height 0. Callers check the arrays for Nothing rather than the result itself.
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Every dot is created before anything else, because Occupy, Draw and the loaders index Dots
    ''' without checks. The given bitmap becomes DImage and is copied once into the fixed 1280 ×
    ''' 1280 FImage, which serves as the background for every later Draw.
    ''' </summary>
    Public Sub New(ByVal image As System.Drawing.Bitmap, ByVal pbox As PictureBox)
        For i As Byte = 0 To 127
            For i2 As Byte = 0 To 127
                Dots(i, i2) = New DrawingDot(i, i2, Me)
            Next
        Next

        DImage = image
        FImage = New Bitmap(1280, 1280)
        Dim gr As Graphics = Graphics.FromImage(FImage)
        gr.DrawImage(image, 0, 0) '本文
        Me.pbox = pbox
    End Sub
    '指定位置(p)に(guisoshi)種の素子を一覧に追加し、使用済みリストにマークします。
    Public Sub AddSoshi(ByVal guisoshi As Byte, ByVal p As Point, Optional ByVal text As String = "")
        If putting Then Exit Sub
        If Not CanOccupy(p, guisoshi) Then Exit Sub
        If guisoshi = 0 Then Exit Sub
        If SoshiCount < 512 Then
            ' Occupy is passed the current count as the slot index before the count goes up, so
            ' each covered dot records this soshi's slot.
            Soshis(SoshiCount) = New DrawingSoshi(guisoshi, Me)
            With Soshis(SoshiCount)
                .X = p.X
                .Y = p.Y
                ' The simulator code is worked out once here; Draw tests it against 11 to choose
                ' the image offset, and SetToField tests it for 253 and 254.
                .soshi = Sim(guisoshi)
                .Text = text
            End With
            Occupy(p, guisoshi, SoshiCount)
            SoshiCount += 1
        End If
    End Sub
    '指定素子(soshinum)を一覧から抹消し、使用済みリストから解除します。
    '素子一覧の欠番はなくなります。
    Public Sub KillSoshi(ByVal soshinum As UShort)
        Occupy(New Point(Soshis(soshinum).X, Soshis(soshinum).Y), Soshis(soshinum).guisoshi, 0, False)
        For i As Short = soshinum To SoshiCount - 2
            Soshis(i) = Soshis(i + 1)
            Occupy(New Point(Soshis(i).X, Soshis(i).Y), Soshis(i).guisoshi, i)
            Soshis(i).Snum = i
        Next
        If SoshiCount > 0 Then SoshiCount -= 1
    End Sub
    '導線の開始点(p)に印を付けるか(b=True)、外します(b=False)。Drawが描きます。
    Public Sub MarkStartPoint(ByVal p As Point, ByVal b As Boolean)
        ' With b False only the flag is cleared; stp still takes the new point.
        mstp = b
        ' STP.GIF is 8 × 8, so it is centred on the dot's pixel centre, p * 10 + 5.
        stp = New Point(p.X * 10 + 1, p.Y * 10 + 1)
    End Sub
    '漢字=英に自動的に入れ替わります。
    Public Function GetSoshiImage(ByVal simsoshi As Byte, Optional ByVal drawvalue As Boolean = False, Optional ByVal value As Boolean = False, Optional ByVal GuiNumber As Boolean = False)
        ' Three tables. With GuiNumber True the code is one of the S constants, as DrawSaveData
        ' passes. Otherwise it is a Sim code (0 to 10, 253 or 254), and drawvalue chooses between
        ' a plain image and an H or L image picked by value. Any other code returns Nothing. Each
        ' call loads a new Image from the Image folder beside the running assembly, so
        ' Image.FromFile throws if that file is missing.
        If GuiNumber Then
            Select Case simsoshi
                Case SAND
                    ' SJKN and SJKP here load the same files as Sim codes 5 and 8 further down, so
                    ' both tables give a kind the same picture.
                    Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/AND.GIF")
                Case SOR
                    Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/OR.GIF")
                Case SNAN
                    Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/NAND.GIF")
                Case SNOR
                    Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/NOR.GIF")
                Case SNOT
                    Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/NOT.GIF")
                Case SJKN
                    Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/JKFFne.GIF")
                Case SDFN
                    Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/DFFne.GIF")
                Case STFN
                    Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/TFFne.GIF")
                Case SJKP
                    Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/JKFF.GIF")
                Case SDFP
                    Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/DFF.GIF")
                Case STFP
                    Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/TFF.GIF")
                Case SIN
                    Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/IN.GIF")
                Case SOUT
                    Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/OUT.GIF")
                Case Else
                    Return Nothing
            End Select
        End If
        If Not drawvalue Then
            Select Case simsoshi
                Case 0
                    Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/AND.GIF")
                Case 1
                    Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/OR.GIF")
                Case 2
                    Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/NAND.GIF")
                Case 3
                    Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/NOR.GIF")
                Case 4
                    Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/NOT.GIF")
                Case 5
                    Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/JKFFne.GIF")
                Case 6
                    Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/DFFne.GIF")
                Case 7
                    Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/TFFne.GIF")
                Case 8
                    Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/JKFF.GIF")
                Case 9
                    Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/DFF.GIF")
                Case 10
                    Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/TFF.GIF")
                Case 253
                    Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/IN.GIF")
                Case 254
                    Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/OUT.GIF")
                Case Else
                    Return Nothing
            End Select
        Else
            Select Case simsoshi
                Case 0
                    ' value True picks the H file and False picks the L file; Draw passes the
                    ' value of the connection found through the soshi's Tanshi(&H10).
                    If value Then
                        Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/ANDH.GIF")
                    Else
                        Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/ANDL.GIF")
                    End If
                Case 1
                    If value Then
                        Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/ORH.GIF")
                    Else
                        Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/ORL.GIF")
                    End If
                Case 2
                    If value Then
                        Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/NANDH.GIF")
                    Else
                        Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/NANDL.GIF")
                    End If
                Case 3
                    If value Then
                        Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/NORH.GIF")
                    Else
                        Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/NORL.GIF")
                    End If
                Case 4
                    If value Then
                        Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/NOTH.GIF")
                    Else
                        Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/NOTL.GIF")
                    End If
                    '順番逆にしないとおかしな挙動となる
                Case 5
                    If value Then
                        Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/JKFFneH.GIF")
                    Else
                        Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/JKFFneL.GIF")
                    End If
                Case 6
                    If value Then
                        Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/DFFneH.GIF")
                    Else
                        Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/DFFneL.GIF")
                    End If
                Case 7
                    If value Then
                        Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/TFFneH.GIF")
                    Else
                        Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/TFFneL.GIF")
                    End If
                Case 8
                    If value Then
                        Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/JKFFH.GIF")
                    Else
                        Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/JKFFL.GIF")
                    End If
                Case 9
                    If value Then
                        Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/DFFH.GIF")
                    Else
                        Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/DFFL.GIF")
                    End If
                Case 10
                    If value Then
                        Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/TFFH.GIF")
                    Else
                        Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/TFFL.GIF")
                    End If
                Case 253
                    If value Then
                        Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/INH.GIF")
                    Else
                        Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/INL.GIF")
                    End If
                Case 254
                    If value Then
                        Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/OUTH.GIF")
                    Else
                        Return Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/OUTL.GIF")
                    End If
                Case Else
                    Return Nothing
            End Select
        End If
    End Function

    '占有します
    Public Sub Occupy(ByVal p As Point, ByVal guisoshi As Byte, ByVal snum As UShort, Optional ByVal b As Boolean = True)
        ' With b True the footprint is marked with isUnderSoshi and the slot number; with b False
        ' the same dots are cleared and snum is forced to 0. Tanshi dots get their code even when
        ' b is False. Lower bounds are clipped at 0, but upper ones are not, so callers must keep
        ' anchors below 120, as CanOccupy does.
        If Not b Then snum = 0
        Select Case guisoshi
            ' Covers a 7 × 5 block from (x-3, y-2) to (x+3, y+2), plus column x+4 for rows y-1 to
            ' y+1 when Y > 1. For anchor (10, 10) that is 7..13 × 8..12 and (14, 9..11), with
            ' tanshi 0 at (6, 9), tanshi 1 at (6, 11) and &H10 at (15, 10).
            Case SAND, SOR, SNAN, SNOR
                Dim x1 As Byte, y1 As Byte
                ' The lower bounds are kept in Byte variables, so the offset is only taken when it
                ' cannot go below 0.
                If p.X < 3 Then x1 = 0 Else x1 = p.X - 3
                If p.Y < 2 Then y1 = 0 Else y1 = p.Y - 2
                For i As Byte = x1 To p.X + 3
                    For i2 As Byte = y1 To p.Y + 2
                        Dots(i, i2).isUnderSoshi = b
                        Dots(i, i2).soshinum = snum
                    Next
                Next
                If p.Y > 1 Then
                    Dim y2 As Byte
                    y2 = p.Y - 1
                    For i As Byte = y2 To p.Y + 1
                        Dots(p.X + 4, i).isUnderSoshi = b
                        Dots(p.X + 4, i).soshinum = snum
                    Next
                End If 'vale

                If p.X > 3 Then
                    If p.Y > 2 Then
                        Dots(p.X - 4, p.Y - 1).isTanshi = b
                        Dots(p.X - 4, p.Y - 1).Tanshi = 0
                        Dots(p.X - 4, p.Y - 1).soshinum = snum
                    End If
                    Dots(p.X - 4, p.Y + 1).isTanshi = b
                    Dots(p.X - 4, p.Y + 1).Tanshi = 1
                    Dots(p.X - 4, p.Y + 1).soshinum = snum
                End If 'input
                Dots(p.X + 5, p.Y).isTanshi = b
                Dots(p.X + 5, p.Y).Tanshi = &H10
                Dots(p.X + 5, p.Y).soshinum = snum 'output
            ' These kinds use the same 7 × 5 block with no extra column. Tanshi &H12 goes at (x-4,
            ' y-1), &H13 at (x-4, y+1) for the JK kinds only, &H10 at (x+4, y-1), &H11 at (x+4,
            ' y+1) and &H0 at (x, y-3). Each is skipped where the anchor is too close to the top
            ' or left edge.
            Case SJKN, SJKP, SDFN, SDFP, STFN, STFP
                Dim x1 As Byte, y1 As Byte
                If p.X < 3 Then x1 = 0 Else x1 = p.X - 3
                If p.Y < 2 Then y1 = 0 Else y1 = p.Y - 2
                For i As Byte = x1 To p.X + 3
                    For i2 As Byte = y1 To p.Y + 2
                        Dots(i, i2).isUnderSoshi = b
                        Dots(i, i2).soshinum = snum
                    Next
                Next
                If p.X > 3 Then
                    If p.Y > 2 Then
                        Dots(p.X - 4, p.Y - 1).isTanshi = b
                        Dots(p.X - 4, p.Y - 1).Tanshi = &H12
                        Dots(p.X - 4, p.Y - 1).soshinum = snum
                    End If
                    If guisoshi = SJKP Or guisoshi = SJKN Then
                        Dots(p.X - 4, p.Y + 1).isTanshi = b
                        Dots(p.X - 4, p.Y + 1).Tanshi = &H13
                        Dots(p.X - 4, p.Y + 1).soshinum = snum
                    End If
                End If 'input
                If p.Y > 2 Then
                    Dots(p.X + 4, p.Y - 1).isTanshi = b
                    Dots(p.X + 4, p.Y - 1).Tanshi = &H10
                    Dots(p.X + 4, p.Y - 1).soshinum = snum
                End If
                Dots(p.X + 4, p.Y + 1).isTanshi = b
                Dots(p.X + 4, p.Y + 1).Tanshi = &H11
                Dots(p.X + 4, p.Y + 1).soshinum = snum 'output
                If p.Y > 3 Then
                    Dots(p.X, p.Y - 3).isTanshi = b
                    Dots(p.X, p.Y - 3).Tanshi = &H0
                    Dots(p.X, p.Y - 3).soshinum = snum
                End If

            ' The loop over rows starts at y1 + 1, so rows y and y+1 are covered once Y is at
            ' least 1, and only row 1 when Y is 0. For anchor (10, 10) this covers 7..13 × 10..11
            ' plus (14, 10).
            Case SIN, SOUT
                Dim x1 As Byte, y1 As Byte
                If p.X < 3 Then x1 = 0 Else x1 = p.X - 3
                If p.Y < 1 Then y1 = 0 Else y1 = p.Y - 1
                For i As Byte = x1 To p.X + 3
                    For i2 As Byte = y1 + 1 To p.Y + 1
                        Dots(i, i2).isUnderSoshi = b
                        Dots(i, i2).soshinum = snum
                    Next
                Next
                Dots(p.X + 4, p.Y).isUnderSoshi = b
                Dots(p.X + 4, p.Y).soshinum = snum
                ' SOUT puts its &H10 tanshi on the left at (x-4, y); SIN puts it at (x+4, y), a
                ' dot that is also marked under the soshi just above.
                If guisoshi = SOUT Then
                    If p.X > 3 Then
                        Dots(p.X - 4, p.Y).isTanshi = b
                        Dots(p.X - 4, p.Y).Tanshi = &H10
                        Dots(p.X - 4, p.Y).soshinum = snum
                    End If
                Else
                    Dots(p.X + 4, p.Y).isTanshi = b
                    Dots(p.X + 4, p.Y).Tanshi = &H10
                    Dots(p.X + 4, p.Y).soshinum = snum
                End If
            ' Covers column x-1 for rows y-2 to y+2 (when X > 0), columns x to x+1 for rows y-1 to
            ' y+1, and row y for columns x+2 to x+3. The input tanshi 0 goes at (x-2, y) when X >
            ' 1 and the output &H10 at (x+4, y).
            Case SNOT
                Dim y1 As Byte
                If p.X > 0 Then
                    If p.Y < 2 Then y1 = 0 Else y1 = p.Y - 2
                    For i2 As Byte = y1 To p.Y + 2
                        Dots(p.X - 1, i2).isUnderSoshi = b
                        Dots(p.X - 1, i2).soshinum = snum
                    Next
                End If
                If p.Y < 1 Then y1 = 0 Else y1 = p.Y - 1
                For i As Byte = p.X To p.X + 1
                    For i2 As Byte = y1 To p.Y + 1
                        Dots(i, i2).isUnderSoshi = b
                        Dots(i, i2).soshinum = snum
                    Next
                Next
                For i As Byte = p.X + 2 To p.X + 3
                    Dots(i, p.Y).isUnderSoshi = b
                    Dots(i, p.Y).soshinum = snum
                Next
                If p.X > 1 Then
                    Dots(p.X - 2, p.Y).isTanshi = b
                    Dots(p.X - 2, p.Y).soshinum = snum
                    Dots(p.X - 2, p.Y).Tanshi = 0
                End If
                Dots(p.X + 4, p.Y).isTanshi = b
                Dots(p.X + 4, p.Y).soshinum = snum
                Dots(p.X + 4, p.Y).Tanshi = &H10
        End Select 'vale
    End Sub
    '占有できるかどうかを返します。
    Public Function CanOccupy(ByVal p As Point, ByVal guisoshi As Byte) As Boolean
        ' A kind not listed here falls through and counts as free. AddSoshi still refuses guisoshi
        ' 0 after this test.
        ' An anchor keeps below 120, as LoadData and Paste ask, so the footprint stays on the grid.
        If p.X >= 120 Or p.Y >= 120 Then Return False
        ' For each kind this checks the same dots that Occupy marks with isUnderSoshi, and returns
        ' False at the first dot that is occupied. It does not check the tanshi dots that Occupy
        ' writes outside the block.
        Select Case guisoshi
            Case SAND, SOR, SNAN, SNOR
                Dim x1 As Byte, y1 As Byte
                If p.X < 3 Then x1 = 0 Else x1 = p.X - 3
                If p.Y < 2 Then y1 = 0 Else y1 = p.Y - 2
                For i As Byte = x1 To p.X + 3
                    For i2 As Byte = y1 To p.Y + 2
                        If Dots(i, i2).isOccupied() Then
                            Return False
                        End If
                    Next
                Next
                If p.Y > 1 Then
                    Dim y2 As Byte
                    y2 = p.Y - 1
                    For i As Byte = y2 To p.Y + 1
                        If Dots(p.X + 4, i).isOccupied() Then
                            Return False
                        End If
                    Next
                End If 'vale
            Case SJKN, SJKP, SDFN, SDFP, STFN, STFP
                Dim x1 As Byte, y1 As Byte
                If p.X < 3 Then x1 = 0 Else x1 = p.X - 3
                If p.Y < 2 Then y1 = 0 Else y1 = p.Y - 2
                For i As Byte = x1 To p.X + 3
                    For i2 As Byte = y1 To p.Y + 2
                        If Dots(i, i2).isOccupied() Then
                            Return False
                        End If
                    Next
                Next
            Case SIN, SOUT
                Dim x1 As Byte, y1 As Byte
                If p.X < 3 Then x1 = 0 Else x1 = p.X - 3
                If p.Y < 1 Then y1 = 0 Else y1 = p.Y - 1
                For i As Byte = x1 To p.X + 3
                    For i2 As Byte = y1 + 1 To p.Y + 1
                        If Dots(i, i2).isOccupied() Then
                            Return False
                        End If
                    Next
                Next
                If Dots(p.X + 4, p.Y).isOccupied() Then
                    Return False
                End If
            Case SNOT
                Dim y1 As Byte
                If p.X > 0 Then
                    If p.Y < 2 Then y1 = 0 Else y1 = p.Y - 2
                    For i2 As Byte = y1 To p.Y + 2
                        If Dots(p.X - 1, i2).isOccupied() Then
                            Return False
                        End If
                    Next
                End If
                If p.Y < 1 Then y1 = 0 Else y1 = p.Y - 1
                For i As Byte = p.X To p.X + 1
                    For i2 As Byte = y1 To p.Y + 1
                        If Dots(i, i2).isOccupied() Then
                            Return False
                        End If
                    Next
                Next
                For i As Byte = p.X + 2 To p.X + 3
                    If Dots(i, p.Y).isOccupied() Then
                        Return False
                    End If
                Next
        End Select
        Return True
    End Function
    '論理素子をシミュレータ用に置き換えます。
    Public Function Sim(ByVal gui As Byte) As Byte
        Select Case gui
            Case SAND : Return 0 'ANDgate
            Case SOR : Return 1 'ORgate
            Case SNAN : Return 2 'NANDgate
            Case SNOR : Return 3 'NORgate
            Case SNOT : Return 4 'NOTgate
            Case SJKN : Return 5 'JKF/NE
            Case SDFN : Return 6 'DF/NE
            Case STFN : Return 7 'TF/NE
            Case SJKP : Return 8
            Case SDFP : Return 9
            Case STFP : Return 10
            Case SIN : Return 253 'IN
            Case SOUT : Return 254 'OUT
            Case Else : Return 255
        End Select 'vale
    End Function
    '描画領域をピクチャボックスに描画します。
    Public Sub Draw(Optional ByVal sf As Field = Nothing)
        Dim gr As Graphics = Graphics.FromImage(DImage)
        gr.DrawImage(FImage, 0, 0) '本文
        Dim dTanshi As New Pen(Color.Black, 2)
        For i As Byte = 0 To 127
            For i2 As Byte = 0 To 127
                If Dots(i, i2).CNDCount > 0 Then
                    With Dots(i, i2)
                        For i3 As Byte = 0 To .CNDCount - 1
                            ' Each connection is drawn from dot centre to dot centre in
                            ' GetPicPoint space, 10 pixels per dot.
                            gr.DrawLine(dTanshi, GetPicPoint(New Point(.X, .Y)), GetPicPoint(New Point(.ConnectingNextDots(i3).X, .ConnectingNextDots(i3).Y)))
                        Next
                        ' A filled 7 × 7 circle marks a dot with more than two connections, unless
                        ' it is flagged kouten. For dot (3, 4) the centre is (35, 45), so the
                        ' circle starts at (31, 41).
                        If .CNDCount > 2 And Not .isKouten Then
                            gr.FillEllipse(Brushes.Black, GetPicPoint(New Point(.X, .Y)).X - 4, GetPicPoint(New Point(.X, .Y)).Y - 4, 7, 7)
                        End If
                    End With
                End If
            Next
        Next
        If sf Is Nothing Then
            For i As Short = 0 To SoshiCount - 1
                If Soshis(i).soshi < 11 Then
                    ' Codes below 11 have their image's top left at ((X-4)*10+4, (Y-3)*10+2):
                    ' anchor (10, 10) gives (64, 72). SIN and SOUT use Y-1 instead, because their
                    ' footprint starts on the anchor row. The label always sits at (X*10-20,
                    ' Y*10-3).
                    gr.DrawImage(GetSoshiImage(Soshis(i).soshi), (Soshis(i).X - 4) * 10 + 4, (Soshis(i).Y - 3) * 10 + 2)
                    gr.DrawString(Soshis(i).Text, New System.Drawing.Font("Arial", 10), Brushes.Blue, Soshis(i).X * 10 - 20, Soshis(i).Y * 10 - 3)
                Else
                    gr.DrawImage(GetSoshiImage(Soshis(i).soshi), (Soshis(i).X - 4) * 10 + 4, (Soshis(i).Y - 1) * 10 + 2)
                    gr.DrawString(Soshis(i).Text, New System.Drawing.Font("Arial", 10), Brushes.Blue, Soshis(i).X * 10 - 20, Soshis(i).Y * 10 - 3)
                End If
            Next
            If mstp Then
                gr.DrawImage(Image.FromFile(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "/Image/STP.GIF"), stp)
            End If
        Else
            For i As Short = 0 To SoshiCount - 1
                If Soshis(i).soshi < 11 Then
                    ' sf.connection is indexed by the number SetDnum stored for the output tanshi;
                    ' a soshi whose output was never numbered reads whatever sits at that index.
                    gr.DrawImage(GetSoshiImage(Soshis(i).soshi, True, sf.connection(Soshis(i).Tanshi(&H10)).GetValue), (Soshis(i).X - 4) * 10 + 4, (Soshis(i).Y - 3) * 10 + 2)
                    gr.DrawString(Soshis(i).Text, New System.Drawing.Font("Arial", 10), Brushes.Blue, Soshis(i).X * 10 - 20, Soshis(i).Y * 10 - 3)
                Else
                    gr.DrawImage(GetSoshiImage(Soshis(i).soshi, True, sf.connection(Soshis(i).Tanshi(&H10)).GetValue), (Soshis(i).X - 4) * 10 + 4, (Soshis(i).Y - 1) * 10 + 2)
                    gr.DrawString(Soshis(i).Text, New System.Drawing.Font("Arial", 10), Brushes.Blue, Soshis(i).X * 10 - 20, Soshis(i).Y * 10 - 3)
                End If
            Next
        End If
        pbox.Invalidate()
    End Sub
    '指定したセーブデータを描画します。
    Public Function DrawSaveData(ByVal sd As SaveData) As Image
        ' A saved width or height of 0 is read as the full grid, so the preview is at least 11
        ' cells on that side. The bitmap is (Width+1)*10+5 pixels wide, so Width 10 gives 115.
        If sd.Width = 0 Then sd.Width = 127
        If sd.Height = 0 Then sd.Height = 127
        Dim Result As New Bitmap((sd.Width + 1) * 10 + 5, (sd.Height + 1) * 10 + 5)
        Dim gr As Graphics = Graphics.FromImage(Result)
        Dim dTanshi As New Pen(Color.Red, 2)
        If sd.DPs IsNot Nothing Then
            For Each DP As DP In sd.DPs
                ' Wires are drawn straight from the CI bits in relative coordinates, in red,
                ' without checking that the neighbouring dot was saved.
                If (DP.CI And &H80) > 0 Then
                    gr.DrawLine(dTanshi, GetPicPoint(New Point(DP.X, DP.Y)), GetPicPoint(New Point(DP.X, DP.Y - 1)))
                End If
                If (DP.CI And &H40) > 0 Then
                    gr.DrawLine(dTanshi, GetPicPoint(New Point(DP.X, DP.Y)), GetPicPoint(New Point(DP.X + 1, DP.Y - 1)))
                End If
                If (DP.CI And &H20) > 0 Then
                    gr.DrawLine(dTanshi, GetPicPoint(New Point(DP.X, DP.Y)), GetPicPoint(New Point(DP.X + 1, DP.Y)))
                End If
                If (DP.CI And &H10) > 0 Then
                    gr.DrawLine(dTanshi, GetPicPoint(New Point(DP.X, DP.Y)), GetPicPoint(New Point(DP.X + 1, DP.Y + 1)))
                End If
                If (DP.CI And &H8) > 0 Then
                    gr.DrawLine(dTanshi, GetPicPoint(New Point(DP.X, DP.Y)), GetPicPoint(New Point(DP.X, DP.Y + 1)))
                End If
                If (DP.CI And &H4) > 0 Then
                    gr.DrawLine(dTanshi, GetPicPoint(New Point(DP.X, DP.Y)), GetPicPoint(New Point(DP.X - 1, DP.Y + 1)))
                End If
                If (DP.CI And &H2) > 0 Then
                    gr.DrawLine(dTanshi, GetPicPoint(New Point(DP.X, DP.Y)), GetPicPoint(New Point(DP.X - 1, DP.Y)))
                End If
                If (DP.CI And &H1) > 0 Then
                    gr.DrawLine(dTanshi, GetPicPoint(New Point(DP.X, DP.Y)), GetPicPoint(New Point(DP.X - 1, DP.Y - 1)))
                End If
            Next
        End If

        ' The remap table turns black pixels of the soshi images red, so they match the red wires
        ' in the preview.
        Dim Matrix(1) As System.Drawing.Imaging.ColorMap
        Matrix(0) = New Imaging.ColorMap
        Matrix(1) = New Imaging.ColorMap
        Dim imageAttr As Imaging.ImageAttributes
        With Matrix(0)
            .OldColor = Color.Black
            .NewColor = Color.Red
        End With
        imageAttr = New Imaging.ImageAttributes
        imageAttr.SetRemapTable(Matrix)

        If sd.DSs IsNot Nothing Then
            For Each DS As DS In sd.DSs
                ' DS stores the S constant, so the GuiNumber table is used here; a kind outside
                ' that table gives Nothing.
                Dim SVT As Image = GetSoshiImage(DS.guisoshi, , , True)

                ' Kinds above SOUT use the Y-3 image offset, as codes below 11 do in Draw; SIN and
                ' SOUT use Y-1, giving the same placement as on the main field.
                If DS.guisoshi > SOUT Then
                    gr.DrawImage(SVT, New Rectangle((DS.X - 4) * 10 + 4, (DS.Y - 3) * 10 + 2, Result.Width, Result.Height), 0, 0, Result.Width, Result.Height, GraphicsUnit.Pixel, imageAttr)
                Else
                    gr.DrawImage(SVT, New Rectangle((DS.X - 4) * 10 + 4, (DS.Y - 1) * 10 + 2, Result.Width, Result.Height), 0, 0, Result.Width, Result.Height, GraphicsUnit.Pixel, imageAttr)
                End If
            Next
        End If
        Return Result
    End Function
    ''' <summary>
    ''' Maps a dot to the pixel at its cell centre, 10 pixels per dot plus 5: dot (3, 4) becomes
    ''' (35, 45).
    ''' </summary>
    Public Function GetPicPoint(ByVal p As Point) As Point
        Return New Point(p.X * 10 + 5, p.Y * 10 + 5)
    End Function
    '文字列stとそれを吐いた点youをログに記録します。
    Public Sub writelog(ByVal st As String, ByVal you As DrawingDot)
        ' Each entry starts on a new line and holds the dot's coordinates and its current Dnum
        ' before the message.
        With you
            log &= vbCrLf & "描画基準点（" & CStr(.X) & "," & CStr(.Y) & "）" & CStr(.Dnum) & ":" & st
        End With
    End Sub
    '全ての描画点由来のデータをリセットします。
    Public Sub ResetAllDot()
        ' Setsuzoku calls this first, so Dnum values from an earlier numbering do not carry into
        ' the new one.
        For i As Byte = 0 To 127
            For i2 As Byte = 0 To 127
                Dots(i, i2).Dnum = 0
            Next
        Next
    End Sub
    '描画領域内の導線の接続を判別し、初項から順に付番します。
    Public Sub Setsuzoku()
        ' Numbering starts at 1 after every Dnum is reset to 0. Each soshi in slot order gets the
        ' next free number and returns the next one to use, so the counter runs through all soshi
        ' in turn.
        Dim nextDnum As UShort = 1
        ResetAllDot()
        For i As Short = 0 To SoshiCount - 1
            nextDnum = Soshis(i).StartSettingDnum(nextDnum)
        Next
    End Sub
    '描画領域内の素子に登場するPotに番号を付与します。
    Public Sub SetDnum()
        ' Copies the Dnum of the dot at each tanshi position into the soshi's Tanshi table, under
        ' the same codes Occupy uses (0, 1, &H0 to &H13). It reads numbers written by Setsuzoku,
        ' so it has to run after it; SetToField calls them in that order.
        For i As Short = 0 To SoshiCount - 1
            With Soshis(i)
                Select Case .guisoshi

                    Case SAND, SOR, SNAN, SNOR
                        If .X > 3 Then
                            If .Y > 0 Then
                                .Tanshi(&H0) = Dots(.X - 4, .Y - 1).Dnum
                            End If
                            .Tanshi(&H1) = Dots(.X - 4, .Y + 1).Dnum
                        End If
                        .Tanshi(&H10) = Dots(.X + 5, .Y).Dnum
                    ' The flip-flop kinds read &H12 and, for JK only, &H13 on the left, &H10 and
                    ' &H11 on the right and &H0 above, at the positions where Occupy marked them.
                    Case SJKN, SJKP, SDFN, SDFP, STFN, STFP
                        'vale

                        If .X > 3 Then
                            If .Y > 0 Then
                                .Tanshi(&H12) = Dots(.X - 4, .Y - 1).Dnum
                            End If
                            If .guisoshi = SJKN Or .guisoshi = SJKP Then
                                .Tanshi(&H13) = Dots(.X - 4, .Y + 1).Dnum
                            End If
                        End If
                        If .Y > 0 Then
                            .Tanshi(&H10) = Dots(.X + 4, .Y - 1).Dnum
                            If .Y > 2 Then
                                .Tanshi(&H0) = Dots(.X, .Y - 3).Dnum
                            End If
                        End If
                        .Tanshi(&H11) = Dots(.X + 4, .Y + 1).Dnum

                    Case SNOT
                        If .X > 1 Then
                            .Tanshi(&H0) = Dots(.X - 2, .Y).Dnum
                        End If
                        .Tanshi(&H10) = Dots(.X + 4, .Y).Dnum
                    Case SIN
                        .Tanshi(&H10) = Dots(.X + 5, .Y).Dnum
                    Case SOUT
                        If .X > 3 Then
                            .Tanshi(&H10) = Dots(.X - 4, .Y).Dnum
                        End If
                End Select
            End With
        Next
    End Sub
    '描画領域内の素子をシミュレータ用領域に登録します。
    '素子の入力、出力が関連を持つ場合は接続情報を書き込みます。
    Public Function SetToField(ByRef sf As Field) As DrawingSoshi(,)
        ' Numbering has to come first: Setsuzoku gives the dots their Dnum, and SetDnum copies
        ' those into each soshi before PutOnSimField reads them.
        Setsuzoku()
        SetDnum()
        ' Row 0 collects the soshi with simulator code 253 and row 1 those with 254, in slot
        ' order. With 512 columns, matching the capacity of Soshis, neither row can overflow.
        Dim io As DrawingSoshi(,) = New DrawingSoshi(1, 511) {}
        Dim nextinoutnum1 As Short = 0, nextinoutnum2 As Short = 0
        For i As Short = 0 To SoshiCount - 1
            Dim Res As UShort = Soshis(i).PutOnSimField(sf)
            ' Only a soshi for which PutOnSimField returns a value above 0 is added to the IN or
            ' OUT list.
            If Res > 0 Then
                Select Case Soshis(i).soshi
                    Case 253
                        io(0, nextinoutnum1) = Soshis(i)
                        nextinoutnum1 += 1
                    Case 254
                        io(1, nextinoutnum2) = Soshis(i)
                        nextinoutnum2 += 1
                End Select
            End If
        Next
        Return io
    End Function

End Class
