''' <summary>
''' Module-level public fields hold shared state for the rest of the program, alongside helpers that
''' build a random four-character address fragment and scale images while keeping their aspect
''' ratio.
''' </summary>
Module modjunosnetdes
    Public ipassign_dev As String
    Public devicenet As String
    Public condev As String
    Public fromdevice As String
    Public endcon As Boolean
    Public ln As Integer
    Public concancel As Boolean
    Public frominterface As String
    Public selinterface As String
    Public drag_device_cat As String
    Public new_connection As Boolean
    Public frame_connection As Boolean
    Public rem_int_sel As String
    Public from_rem_con As Boolean
    Public interfaces_selected(15) As String
    Public booldoinvoke As Boolean
    Public seldevcat As String
    Public int_cat As String

    'Mac Address calculating algo
    Function CreateMacAddr() As String
        Dim x As Integer
        Dim mactime As Date
        Dim macaddr As String

        mactime = TimeOfDay
        macaddr = ""

        Randomize(mactime.ToOADate)
        ' Two passes, each appending a letter then a digit, give a four-character result such as
        ' "c4e7".
        For x = 0 To 1
            macaddr = macaddr & AtoF() & zerotoNine()
        Next
        Return macaddr
    End Function
    Function AtoF() As String
        ' The Mod 6 result, truncated by Int, is 0 to 5, so the character is "a" through "f".
        AtoF = Chr(97 + Int(Rnd() * 862150000 Mod 6))
    End Function

    Function zerotoNine() As String
        ' The offset 0 to 9 from code 48 yields the characters "0" through "9".
        zerotoNine = Chr(48 + Int(Rnd() * 862150000 Mod 10))
    End Function

    Function ScaleImage(ByVal OldImage As Image, ByVal TargetHeight As Integer, ByVal TargetWidth As Integer) As Image
        ' Calculates a scaled image from the source image, keeping its aspect ratio.
        Dim h As Integer = TargetHeight
        ' Width follows from the target height by the source ratio: a 200x100 image at height 50
        ' gives width 100.
        Dim w As Integer = h / OldImage.Height * OldImage.Width

        ' When the width overflows, width is clamped and height recomputed: with target width 80,
        ' the 200x100 example becomes 80x40.
        If w > TargetWidth Then
            w = TargetWidth
            h = w / OldImage.Width * OldImage.Height
        End If

        Return New Bitmap(OldImage, w, h)
    End Function
End Module
