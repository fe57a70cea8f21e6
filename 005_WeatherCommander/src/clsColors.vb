''' <summary>
''' Every Get method passes Alpha to Color.FromArgb, which throws ArgumentException
''' unless it lies in 0 to 255. 0 is fully transparent and 255 opaque.
''' </summary>
Public Class clsColors

    ''' <summary>
    ''' The 255 alpha stored in these fields is never used. Every method copies only R, G and B and
    ''' takes the Alpha argument.
    ''' </summary>
    Private ColorWhite As Color = Color.FromArgb(255, 255, 255, 255)
    ''' <summary>
    ''' These fields form one scale running from white through the greys, blues, greens, yellows and
    ''' oranges to red. The banded methods below walk it in that order, so neighbouring value ranges
    ''' get neighbouring colours. Changing one field's R, G or B recolours every method that reads
    ''' it.
    ''' </summary>
    Private ColorWhiteGray As Color = Color.FromArgb(255, 230, 230, 230)

    Private ColorLightGray As Color = Color.FromArgb(255, 190, 190, 190)
    Private ColorGray As Color = Color.FromArgb(255, 150, 150, 150)
    Private ColorDarkGray As Color = Color.FromArgb(255, 100, 100, 100)

    ''' <summary>
    ''' The blues are declared light to dark, but GetPressColor and GetWindColor use them as Blue,
    ''' then SkyBlue, then LightBlue as the value rises. GetTempColor puts DarkBlue before that
    ''' sequence.
    ''' </summary>
    Private ColorLightBlue As Color = Color.FromArgb(255, 100, 225, 255)
    Private ColorSkyBlue As Color = Color.FromArgb(255, 100, 165, 255)
    Private ColorBlue As Color = Color.FromArgb(255, 80, 100, 255)
    ''' <summary>
    ''' Only GetTempColor and GetFogEndColor read ColorDarkBlue.
    ''' </summary>
    Private ColorDarkBlue As Color = Color.FromArgb(255, 0, 0, 255)

    Private ColorLightGreen As Color = Color.FromArgb(255, 144, 238, 144)
    Private ColorMedGreen As Color = Color.FromArgb(255, 0, 255, 0)
    Private ColorGreen As Color = Color.FromArgb(255, 0, 200, 0)
    Private ColorDarkGreen As Color = Color.FromArgb(255, 0, 128, 0)

    Private ColorLightYellow As Color = Color.FromArgb(255, 255, 255, 150)
    Private ColorYellow As Color = Color.FromArgb(255, 255, 255, 0)
    ''' <summary>
    ''' ColorLightOrange sits between yellow and orange. GetPressColor, GetTempColor, GetWindColor
    ''' and GetFogEndColor use it, while GetCBaseColor and GetFogAltColor go straight from yellow to
    ''' orange.
    ''' </summary>
    Private ColorLightOrange As Color = Color.FromArgb(255, 255, 225, 0)
    Private ColorOrange As Color = Color.FromArgb(255, 255, 165, 0)

    Private ColorLightRed As Color = Color.FromArgb(255, 255, 100, 60)
    Private ColorRed As Color = Color.FromArgb(255, 255, 0, 0)

    Private ColorPurple As Color = Color.FromArgb(255, 255, 0, 255)


    ''' <summary>
    ''' Maps a type number from 0 to 7 to one of eight fixed colours with a Select Case rather than
    ''' ranges. Its palette comes from its own locals, not the class fields.
    ''' </summary>
    Public Function GetTypeColor(ByVal Nr As Integer, ByVal Alpha As Integer) As Color

        ' With no Case Else, ColorA keeps the default Color value (Color.Empty) when Nr is outside
        ' 0 to 7. Callers then get a colour whose alpha is 0 whatever Alpha they passed.
        Dim ColorA As Color
        ' These locals are built here with Alpha and do not read the class fields, so this sky
        ' blue (135, 206, 235) differs from ColorSkyBlue (100, 165, 255).
        Dim Color1 As Color = Color.FromArgb(Alpha, 255, 255, 255) 'White
        ' All eight colours are built on every call before Nr is looked at. An out-of-range Alpha
        ' therefore throws even when Nr matches no case.
        Dim Color2 As Color = Color.FromArgb(Alpha, 0, 0, 255)    'Blue
        Dim Color3 As Color = Color.FromArgb(Alpha, 135, 206, 235) 'SkyBlue
        Dim Color4 As Color = Color.FromArgb(Alpha, 0, 128, 0)     'Green
        Dim Color5 As Color = Color.FromArgb(Alpha, 255, 255, 0)   'Yellow
        Dim Color6 As Color = Color.FromArgb(Alpha, 255, 165, 0)   'Orange
        Dim Color7 As Color = Color.FromArgb(Alpha, 255, 0, 255)   'Purple
        Dim Color8 As Color = Color.FromArgb(Alpha, 255, 0, 0)      'Red

        ' The case order is not the declaration order: 0 blue, 1 sky blue, 2 green, 3 yellow, 4
        ' red (Color8), 5 orange, 6 purple, 7 white. Adding a type means adding a case here and a
        ' local above.
        Select Case Nr
            Case 0
                ColorA = Color2
            Case 1
                ColorA = Color3
            Case 2
                ColorA = Color4
            Case 3
                ColorA = Color5
            Case 4
                ColorA = Color8
            Case 5
                ColorA = Color6
            Case 6
                ColorA = Color7
            Case 7
                ColorA = Color1
        End Select
        ' Each case copies a whole local, so the alpha of the result is always the Alpha argument.
        Return ColorA

    End Function

    ''' <summary>
    ''' Picks one of 17 colours for a pressure value in bands 5 wide between 970 and 1050. Each band
    ''' excludes its lower bound and includes its upper one.
    ''' </summary>
    Public Function GetPressColor(ByVal Value As Integer, ByVal Alpha As Integer) As Color
        Dim ColorA As Color

        ' Everything at or below 970 is white, including zero and negative values, so there is no
        ' lower limit.
        If Value <= 970 Then
            ' Each ElseIf is reached only after the earlier tests failed, so its lower-bound check
            ' repeats what is already known. Moving a band edge means editing the bound in both
            ' neighbouring tests.
            ColorA = Color.FromArgb(Alpha, ColorWhite.R, ColorWhite.G, ColorWhite.B)
        ElseIf Value > 970 And Value <= 975 Then
            ColorA = Color.FromArgb(Alpha, ColorWhiteGray.R, ColorWhiteGray.G, ColorWhiteGray.B)

        ElseIf Value > 975 And Value <= 980 Then
            ColorA = Color.FromArgb(Alpha, ColorLightGray.R, ColorLightGray.G, ColorLightGray.B)
        ElseIf Value > 980 And Value <= 985 Then
            ColorA = Color.FromArgb(Alpha, ColorGray.R, ColorGray.G, ColorGray.B)
        ElseIf Value > 985 And Value <= 990 Then
            ColorA = Color.FromArgb(Alpha, ColorDarkGray.R, ColorDarkGray.G, ColorDarkGray.B)

        ElseIf Value > 990 And Value <= 995 Then
            ColorA = Color.FromArgb(Alpha, ColorBlue.R, ColorBlue.G, ColorBlue.B)
        ElseIf Value > 995 And Value <= 1000 Then
            ColorA = Color.FromArgb(Alpha, ColorSkyBlue.R, ColorSkyBlue.G, ColorSkyBlue.B)
        ElseIf Value > 1000 And Value <= 1005 Then
            ColorA = Color.FromArgb(Alpha, ColorLightBlue.R, ColorLightBlue.G, ColorLightBlue.B)

        ElseIf Value > 1005 And Value <= 1010 Then
            ColorA = Color.FromArgb(Alpha, ColorLightGreen.R, ColorLightGreen.G, ColorLightGreen.B)
        ElseIf Value > 1010 And Value <= 1015 Then
            ' For example, 1013 fails every test up to 1010, then meets > 1010 and <= 1015, giving
            ' ColorMedGreen (0, 255, 0). 1015 itself also lands here, and 1016 moves on to
            ' ColorGreen.
            ColorA = Color.FromArgb(Alpha, ColorMedGreen.R, ColorMedGreen.G, ColorMedGreen.B)
        ElseIf Value > 1015 And Value <= 1020 Then
            ColorA = Color.FromArgb(Alpha, ColorGreen.R, ColorGreen.G, ColorGreen.B)
        ElseIf Value > 1020 And Value <= 1025 Then
            ColorA = Color.FromArgb(Alpha, ColorDarkGreen.R, ColorDarkGreen.G, ColorDarkGreen.B)

        ElseIf Value > 1025 And Value <= 1030 Then
            ColorA = Color.FromArgb(Alpha, ColorLightYellow.R, ColorLightYellow.G, ColorLightYellow.B)
        ElseIf Value > 1030 And Value <= 1035 Then
            ColorA = Color.FromArgb(Alpha, ColorYellow.R, ColorYellow.G, ColorYellow.B)
        ElseIf Value > 1035 And Value <= 1040 Then
            ColorA = Color.FromArgb(Alpha, ColorLightOrange.R, ColorLightOrange.G, ColorLightOrange.B)
        ElseIf Value > 1040 And Value <= 1045 Then
            ColorA = Color.FromArgb(Alpha, ColorOrange.R, ColorOrange.G, ColorOrange.B)

        ElseIf Value > 1045 And Value <= 1050 Then
            ColorA = Color.FromArgb(Alpha, ColorLightRed.R, ColorLightRed.G, ColorLightRed.B)
        ElseIf Value > 1050 Then
            ' Any value above 1050 is red. Together with the first branch, this covers every
            ' Integer, so ColorA is always assigned.
            ColorA = Color.FromArgb(Alpha, ColorRed.R, ColorRed.G, ColorRed.B)
        End If

        Return ColorA
    End Function

    ''' <summary>
    ''' Picks a temperature colour. Below zero the bands are 5 wide; above zero they alternate
    ''' between 2 and 3 wide (0–2, 2–5, 5–7, 7–10, and so on up to 35). Upper bounds are inclusive.
    ''' </summary>
    Public Function GetTempColor(ByVal Value As Integer, ByVal Alpha As Integer) As Color
        Dim ColorA As Color

        ' Values of -15 and below are white, with no lower limit.
        If Value <= -15 Then
            ColorA = Color.FromArgb(Alpha, ColorWhite.R, ColorWhite.G, ColorWhite.B)
        ElseIf Value > -15 And Value <= -10 Then
            ColorA = Color.FromArgb(Alpha, ColorWhiteGray.R, ColorWhiteGray.G, ColorWhiteGray.B)
        ElseIf Value > -10 And Value <= -5 Then
            ColorA = Color.FromArgb(Alpha, ColorLightGray.R, ColorLightGray.G, ColorLightGray.B)
        ElseIf Value > -5 And Value <= 0 Then
            ' Zero falls in this band (> -5 and <= 0), so exactly 0 is grey. 1 and 2 take the
            ' darker grey below.
            ColorA = Color.FromArgb(Alpha, ColorGray.R, ColorGray.G, ColorGray.B)
        ElseIf Value > 0 And Value <= 2 Then
            ColorA = Color.FromArgb(Alpha, ColorDarkGray.R, ColorDarkGray.G, ColorDarkGray.B)

        ElseIf Value > 2 And Value <= 5 Then
            ' This is the only banded method that uses ColorDarkBlue as a step between the greys
            ' and ColorBlue.
            ColorA = Color.FromArgb(Alpha, ColorDarkBlue.R, ColorDarkBlue.G, ColorDarkBlue.B)
        ElseIf Value > 5 And Value <= 7 Then
            ColorA = Color.FromArgb(Alpha, ColorBlue.R, ColorBlue.G, ColorBlue.B)
        ElseIf Value > 7 And Value <= 10 Then
            ColorA = Color.FromArgb(Alpha, ColorSkyBlue.R, ColorSkyBlue.G, ColorSkyBlue.B)
        ElseIf Value > 10 And Value <= 12 Then
            ColorA = Color.FromArgb(Alpha, ColorLightBlue.R, ColorLightBlue.G, ColorLightBlue.B)

        ElseIf Value > 12 And Value <= 15 Then
            ColorA = Color.FromArgb(Alpha, ColorLightGreen.R, ColorLightGreen.G, ColorLightGreen.B)
        ElseIf Value > 15 And Value <= 17 Then
            ColorA = Color.FromArgb(Alpha, ColorMedGreen.R, ColorMedGreen.G, ColorMedGreen.B)
        ElseIf Value > 17 And Value <= 20 Then
            ' For example, 18 is > 17 and <= 20, so it gets ColorGreen (0, 200, 0). 17 stays in
            ' the ColorMedGreen band above.
            ColorA = Color.FromArgb(Alpha, ColorGreen.R, ColorGreen.G, ColorGreen.B)
        ElseIf Value > 20 And Value <= 22 Then
            ColorA = Color.FromArgb(Alpha, ColorDarkGreen.R, ColorDarkGreen.G, ColorDarkGreen.B)

        ElseIf Value > 22 And Value <= 25 Then
            ColorA = Color.FromArgb(Alpha, ColorLightYellow.R, ColorLightYellow.G, ColorLightYellow.B)
        ElseIf Value > 25 And Value <= 27 Then
            ColorA = Color.FromArgb(Alpha, ColorYellow.R, ColorYellow.G, ColorYellow.B)
        ElseIf Value > 27 And Value <= 30 Then
            ColorA = Color.FromArgb(Alpha, ColorLightOrange.R, ColorLightOrange.G, ColorLightOrange.B)
        ElseIf Value > 30 And Value <= 32 Then
            ColorA = Color.FromArgb(Alpha, ColorOrange.R, ColorOrange.G, ColorOrange.B)

        ElseIf Value > 32 And Value <= 35 Then
            ColorA = Color.FromArgb(Alpha, ColorLightRed.R, ColorLightRed.G, ColorLightRed.B)
        ElseIf Value > 35 Then
            ' Above 35 everything is red. As in GetPressColor, the first and last branches are
            ' open-ended, so no Integer leaves ColorA unset.
            ColorA = Color.FromArgb(Alpha, ColorRed.R, ColorRed.G, ColorRed.B)
        End If

        Return ColorA
    End Function

    ''' <summary>
    ''' Picks a wind colour with bands that include their lower bound and exclude their upper one,
    ''' the reverse of GetPressColor and GetTempColor. The bands are 1 wide from 3 to 8 and 2 wide
    ''' from 8 to 30.
    ''' </summary>
    Public Function GetWindColor(ByVal Value As Integer, ByVal Alpha As Integer) As Color
        Dim ColorA As Color

        ' Anything below 3, including negatives, is white.
        If Value < 3 Then
            ColorA = Color.FromArgb(Alpha, ColorWhite.R, ColorWhite.G, ColorWhite.B)
        ElseIf Value >= 3 And Value < 4 Then
            ColorA = Color.FromArgb(Alpha, ColorWhiteGray.R, ColorWhiteGray.G, ColorWhiteGray.B)
        ElseIf Value >= 4 And Value < 5 Then
            ColorA = Color.FromArgb(Alpha, ColorLightGray.R, ColorLightGray.G, ColorLightGray.B)
        ElseIf Value >= 5 And Value < 6 Then
            ColorA = Color.FromArgb(Alpha, ColorGray.R, ColorGray.G, ColorGray.B)
        ElseIf Value >= 6 And Value < 7 Then
            ColorA = Color.FromArgb(Alpha, ColorDarkGray.R, ColorDarkGray.G, ColorDarkGray.B)

        ElseIf Value >= 7 And Value < 8 Then
            ColorA = Color.FromArgb(Alpha, ColorBlue.R, ColorBlue.G, ColorBlue.B)
        ElseIf Value >= 8 And Value < 10 Then
            ' For example, 9 satisfies >= 8 and < 10, so it gets ColorSkyBlue. 10 moves to
            ' ColorLightBlue because the upper bound is exclusive.
            ColorA = Color.FromArgb(Alpha, ColorSkyBlue.R, ColorSkyBlue.G, ColorSkyBlue.B)
        ElseIf Value >= 10 And Value < 12 Then
            ColorA = Color.FromArgb(Alpha, ColorLightBlue.R, ColorLightBlue.G, ColorLightBlue.B)

        ElseIf Value >= 12 And Value < 14 Then
            ColorA = Color.FromArgb(Alpha, ColorLightGreen.R, ColorLightGreen.G, ColorLightGreen.B)
        ElseIf Value >= 14 And Value < 16 Then
            ColorA = Color.FromArgb(Alpha, ColorMedGreen.R, ColorMedGreen.G, ColorMedGreen.B)
        ElseIf Value >= 16 And Value < 18 Then
            ColorA = Color.FromArgb(Alpha, ColorGreen.R, ColorGreen.G, ColorGreen.B)
        ElseIf Value >= 18 And Value < 20 Then
            ColorA = Color.FromArgb(Alpha, ColorDarkGreen.R, ColorDarkGreen.G, ColorDarkGreen.B)

        ElseIf Value >= 20 And Value < 22 Then
            ColorA = Color.FromArgb(Alpha, ColorLightYellow.R, ColorLightYellow.G, ColorLightYellow.B)
        ElseIf Value >= 22 And Value < 24 Then
            ColorA = Color.FromArgb(Alpha, ColorYellow.R, ColorYellow.G, ColorYellow.B)
        ElseIf Value >= 24 And Value < 26 Then
            ColorA = Color.FromArgb(Alpha, ColorLightOrange.R, ColorLightOrange.G, ColorLightOrange.B)
        ElseIf Value >= 26 And Value < 28 Then
            ColorA = Color.FromArgb(Alpha, ColorOrange.R, ColorOrange.G, ColorOrange.B)

        ElseIf Value >= 28 And Value < 30 Then
            ColorA = Color.FromArgb(Alpha, ColorLightRed.R, ColorLightRed.G, ColorLightRed.B)
        ElseIf Value >= 30 Then
            ' 30 and above is red. With the first branch, this leaves no Integer unmatched.
            ColorA = Color.FromArgb(Alpha, ColorRed.R, ColorRed.G, ColorRed.B)
        End If

        Return ColorA
    End Function

    ''' <summary>
    ''' Colours the magnitude of a value up to 10000 in ten steps of 1000, each written as two
    ''' 500-wide branches with the same colour. It runs from red near zero to white near 10000, the
    ''' mirror of GetFogAltColor.
    ''' </summary>
    Public Function GetCBaseColor(ByVal Value As Integer, ByVal Alpha As Integer) As Color
        Dim ColorA As Color

        ' Negative inputs take their absolute value's colour, so -4200 and 4200 match. Math.Abs
        ' throws OverflowException for Integer.MinValue.
        Value = Math.Abs(Value)

        ' The top two branches give the same colour, as does each later pair. Splitting a
        ' 1000-wide step into two colours needs only one branch changed.
        If Value > 9500 And Value <= 10000 Then
            ColorA = Color.FromArgb(Alpha, ColorWhite.R, ColorWhite.G, ColorWhite.B)
        ElseIf Value > 9000 And Value <= 9500 Then
            ColorA = Color.FromArgb(Alpha, ColorWhite.R, ColorWhite.G, ColorWhite.B)
        ElseIf Value > 8500 And Value <= 9000 Then
            ColorA = Color.FromArgb(Alpha, ColorSkyBlue.R, ColorSkyBlue.G, ColorSkyBlue.B)
        ElseIf Value > 8000 And Value <= 8500 Then
            ColorA = Color.FromArgb(Alpha, ColorSkyBlue.R, ColorSkyBlue.G, ColorSkyBlue.B)

        ElseIf Value > 7500 And Value <= 8000 Then
            ColorA = Color.FromArgb(Alpha, ColorBlue.R, ColorBlue.G, ColorBlue.B)
        ElseIf Value > 7000 And Value <= 7500 Then
            ColorA = Color.FromArgb(Alpha, ColorBlue.R, ColorBlue.G, ColorBlue.B)
        ElseIf Value > 6500 And Value <= 7000 Then
            ColorA = Color.FromArgb(Alpha, ColorLightGreen.R, ColorLightGreen.G, ColorLightGreen.B)
        ElseIf Value > 6000 And Value <= 6500 Then
            ColorA = Color.FromArgb(Alpha, ColorLightGreen.R, ColorLightGreen.G, ColorLightGreen.B)

        ElseIf Value > 5500 And Value <= 6000 Then
            ColorA = Color.FromArgb(Alpha, ColorGreen.R, ColorGreen.G, ColorGreen.B)
        ElseIf Value > 5000 And Value <= 5500 Then
            ColorA = Color.FromArgb(Alpha, ColorGreen.R, ColorGreen.G, ColorGreen.B)
        ElseIf Value > 4500 And Value <= 5000 Then
            ColorA = Color.FromArgb(Alpha, ColorDarkGreen.R, ColorDarkGreen.G, ColorDarkGreen.B)
        ElseIf Value > 4000 And Value <= 4500 Then
            ' For example, 4200 fails every test down to > 4000 and <= 4500, giving
            ' ColorDarkGreen. Any value from 4001 to 5000 gives the same result.
            ColorA = Color.FromArgb(Alpha, ColorDarkGreen.R, ColorDarkGreen.G, ColorDarkGreen.B)

        ElseIf Value > 3500 And Value <= 4000 Then
            ColorA = Color.FromArgb(Alpha, ColorYellow.R, ColorYellow.G, ColorYellow.B)
        ElseIf Value > 3000 And Value <= 3500 Then
            ColorA = Color.FromArgb(Alpha, ColorYellow.R, ColorYellow.G, ColorYellow.B)
        ElseIf Value > 2500 And Value <= 3000 Then
            ColorA = Color.FromArgb(Alpha, ColorOrange.R, ColorOrange.G, ColorOrange.B)
        ElseIf Value > 2000 And Value <= 2500 Then
            ColorA = Color.FromArgb(Alpha, ColorOrange.R, ColorOrange.G, ColorOrange.B)

        ElseIf Value > 1500 And Value <= 2000 Then
            ColorA = Color.FromArgb(Alpha, ColorLightRed.R, ColorLightRed.G, ColorLightRed.B)
        ElseIf Value > 1000 And Value <= 1500 Then
            ColorA = Color.FromArgb(Alpha, ColorLightRed.R, ColorLightRed.G, ColorLightRed.B)
        ElseIf Value > 500 And Value <= 1000 Then
            ColorA = Color.FromArgb(Alpha, ColorRed.R, ColorRed.G, ColorRed.B)
        ElseIf Value >= 0 And Value <= 500 Then
            ' Zero is caught here because this test, unlike the others, includes its lower bound.
            ColorA = Color.FromArgb(Alpha, ColorRed.R, ColorRed.G, ColorRed.B)
        End If

        ' Magnitudes above 10000 match no branch, so ColorA stays the default Color.Empty and the
        ' Alpha argument is not applied.
        Return ColorA
    End Function

    ''' <summary>
    ''' Colours a count in four bands 4 wide, lower bound included: below 4 blue, 4–7 green, 8–11
    ''' orange, 12 and up red. Negative values fall into the blue band.
    ''' </summary>
    Public Function GetCDensityColor(ByVal Value As Integer, ByVal Alpha As Integer) As Color
        Dim ColorA As Color

        If Value < 4 Then
            ColorA = Color.FromArgb(Alpha, ColorBlue.R, ColorBlue.G, ColorBlue.B)
        ElseIf Value >= 4 And Value < 8 Then
            ColorA = Color.FromArgb(Alpha, ColorGreen.R, ColorGreen.G, ColorGreen.B)
        ElseIf Value >= 8 And Value < 12 Then
            ' For example, 9 is >= 8 and < 12, so it gets ColorOrange (255, 165, 0).
            ColorA = Color.FromArgb(Alpha, ColorOrange.R, ColorOrange.G, ColorOrange.B)
        ElseIf Value >= 12 Then
            ColorA = Color.FromArgb(Alpha, ColorRed.R, ColorRed.G, ColorRed.B)
        End If

        Return ColorA
    End Function

    ''' <summary>
    ''' Matches exact values 0 to 5 rather than ranges: 0 red, 1 orange, 2 yellow, 3 green, 4 sky
    ''' blue, 5 blue.
    ''' </summary>
    Public Function GetCSizeColor(ByVal Value As Integer, ByVal Alpha As Integer) As Color
        Dim ColorA As Color

        If Value = 0 Then
            ColorA = Color.FromArgb(Alpha, ColorRed.R, ColorRed.G, ColorRed.B)
        ElseIf Value = 1 Then
            ColorA = Color.FromArgb(Alpha, ColorOrange.R, ColorOrange.G, ColorOrange.B)
        ElseIf Value = 2 Then
            ColorA = Color.FromArgb(Alpha, ColorYellow.R, ColorYellow.G, ColorYellow.B)
        ElseIf Value = 3 Then
            ColorA = Color.FromArgb(Alpha, ColorGreen.R, ColorGreen.G, ColorGreen.B)
        ElseIf Value = 4 Then
            ColorA = Color.FromArgb(Alpha, ColorSkyBlue.R, ColorSkyBlue.G, ColorSkyBlue.B)
        ElseIf Value = 5 Then
            ColorA = Color.FromArgb(Alpha, ColorBlue.R, ColorBlue.G, ColorBlue.B)
        End If

        ' Any other value, negative or above 5, returns Color.Empty with alpha 0.
        Return ColorA
    End Function

    ''' <summary>
    ''' Treats the value as a flag: only exactly 1 gives red. 0, 2 and negatives all keep the sky
    ''' blue default.
    ''' </summary>
    Public Function GetHasTowerColor(ByVal Value As Integer, ByVal Alpha As Integer) As Color
        ' The default is built before the test, so an invalid Alpha throws here for every Value.
        Dim ColorA As Color = Color.FromArgb(Alpha, ColorSkyBlue.R, ColorSkyBlue.G, ColorSkyBlue.B)

        If Value = 1 Then
            ColorA = Color.FromArgb(Alpha, ColorRed.R, ColorRed.G, ColorRed.B)
        End If

        Return ColorA
    End Function

    ''' <summary>
    ''' Colours a value from 0 to 60 in bands 5 wide that include their lower bound, with white at
    ''' the top and red at the bottom. The topmost band, 55–60, also includes 60.
    ''' </summary>
    Public Function GetFogEndColor(ByVal Value As Integer, ByVal Alpha As Integer) As Color
        ' This default remains only for values above 60, which reach none of the branches. So
        ' values over 60 share sky blue with the 50–54 band.
        Dim ColorA As Color = Color.FromArgb(Alpha, ColorSkyBlue.R, ColorSkyBlue.G, ColorSkyBlue.B)

        If Value <= 60 And Value >= 55 Then
            ColorA = Color.FromArgb(Alpha, ColorWhite.R, ColorWhite.G, ColorWhite.B)
        ElseIf Value < 55 And Value >= 50 Then
            ColorA = Color.FromArgb(Alpha, ColorSkyBlue.R, ColorSkyBlue.G, ColorSkyBlue.B)
        ElseIf Value < 50 And Value >= 45 Then
            ColorA = Color.FromArgb(Alpha, ColorBlue.R, ColorBlue.G, ColorBlue.B)
        ElseIf Value < 45 And Value >= 40 Then
            ' For example, 42 is < 45 and >= 40, so it gets ColorDarkBlue (0, 0, 255).
            ColorA = Color.FromArgb(Alpha, ColorDarkBlue.R, ColorDarkBlue.G, ColorDarkBlue.B)
        ElseIf Value < 40 And Value >= 35 Then
            ColorA = Color.FromArgb(Alpha, ColorLightGreen.R, ColorLightGreen.G, ColorLightGreen.B)
        ElseIf Value < 35 And Value >= 30 Then
            ColorA = Color.FromArgb(Alpha, ColorGreen.R, ColorGreen.G, ColorGreen.B)
        ElseIf Value < 30 And Value >= 25 Then
            ColorA = Color.FromArgb(Alpha, ColorDarkGreen.R, ColorDarkGreen.G, ColorDarkGreen.B)
        ElseIf Value < 25 And Value >= 20 Then
            ColorA = Color.FromArgb(Alpha, ColorYellow.R, ColorYellow.G, ColorYellow.B)
        ElseIf Value < 20 And Value >= 15 Then
            ColorA = Color.FromArgb(Alpha, ColorLightOrange.R, ColorLightOrange.G, ColorLightOrange.B)
        ElseIf Value < 15 And Value >= 10 Then
            ColorA = Color.FromArgb(Alpha, ColorOrange.R, ColorOrange.G, ColorOrange.B)
        ElseIf Value < 10 And Value >= 5 Then
            ColorA = Color.FromArgb(Alpha, ColorLightRed.R, ColorLightRed.G, ColorLightRed.B)
        ElseIf Value < 5 Then
            ' Everything under 5, including negatives, is red. With the default above, every
            ' Integer gets a colour.
            ColorA = Color.FromArgb(Alpha, ColorRed.R, ColorRed.G, ColorRed.B)
        End If

        Return ColorA
    End Function

    ''' <summary>
    ''' Uses the same ten 1000-wide steps as GetCBaseColor but in reverse: white near zero up to red
    ''' near 10000. The two scales colour a given magnitude from opposite ends.
    ''' </summary>
    Public Function GetFogAltColor(ByVal Value As Integer, ByVal Alpha As Integer) As Color

        Dim ColorA As Color

        ' The sign is dropped so negative altitudes take the same colour as positive ones.
        Value = Math.Abs(Value)

        ' Each pair of 500-wide branches shares one colour, as in GetCBaseColor.
        If Value > 9500 And Value <= 10000 Then
            ColorA = Color.FromArgb(Alpha, ColorRed.R, ColorRed.G, ColorRed.B)
        ElseIf Value > 9000 And Value <= 9500 Then
            ColorA = Color.FromArgb(Alpha, ColorRed.R, ColorRed.G, ColorRed.B)
        ElseIf Value > 8500 And Value <= 9000 Then
            ColorA = Color.FromArgb(Alpha, ColorLightRed.R, ColorLightRed.G, ColorLightRed.B)
        ElseIf Value > 8000 And Value <= 8500 Then
            ColorA = Color.FromArgb(Alpha, ColorLightRed.R, ColorLightRed.G, ColorLightRed.B)

        ElseIf Value > 7500 And Value <= 8000 Then
            ColorA = Color.FromArgb(Alpha, ColorOrange.R, ColorOrange.G, ColorOrange.B)
        ElseIf Value > 7000 And Value <= 7500 Then
            ColorA = Color.FromArgb(Alpha, ColorOrange.R, ColorOrange.G, ColorOrange.B)
        ElseIf Value > 6500 And Value <= 7000 Then
            ColorA = Color.FromArgb(Alpha, ColorYellow.R, ColorYellow.G, ColorYellow.B)
        ElseIf Value > 6000 And Value <= 6500 Then
            ColorA = Color.FromArgb(Alpha, ColorYellow.R, ColorYellow.G, ColorYellow.B)

        ElseIf Value > 5500 And Value <= 6000 Then
            ColorA = Color.FromArgb(Alpha, ColorDarkGreen.R, ColorDarkGreen.G, ColorDarkGreen.B)
        ElseIf Value > 5000 And Value <= 5500 Then
            ColorA = Color.FromArgb(Alpha, ColorDarkGreen.R, ColorDarkGreen.G, ColorDarkGreen.B)
        ElseIf Value > 4500 And Value <= 5000 Then
            ' For example, 4700 is > 4500 and <= 5000, so it gets ColorGreen. The same magnitude
            ' in GetCBaseColor gives ColorDarkGreen.
            ColorA = Color.FromArgb(Alpha, ColorGreen.R, ColorGreen.G, ColorGreen.B)
        ElseIf Value > 4000 And Value <= 4500 Then
            ColorA = Color.FromArgb(Alpha, ColorGreen.R, ColorGreen.G, ColorGreen.B)

        ElseIf Value > 3500 And Value <= 4000 Then
            ColorA = Color.FromArgb(Alpha, ColorLightGreen.R, ColorLightGreen.G, ColorLightGreen.B)
        ElseIf Value > 3000 And Value <= 3500 Then
            ColorA = Color.FromArgb(Alpha, ColorLightGreen.R, ColorLightGreen.G, ColorLightGreen.B)
        ElseIf Value > 2500 And Value <= 3000 Then
            ColorA = Color.FromArgb(Alpha, ColorBlue.R, ColorBlue.G, ColorBlue.B)
        ElseIf Value > 2000 And Value <= 2500 Then
            ColorA = Color.FromArgb(Alpha, ColorBlue.R, ColorBlue.G, ColorBlue.B)

        ElseIf Value > 1500 And Value <= 2000 Then
            ColorA = Color.FromArgb(Alpha, ColorSkyBlue.R, ColorSkyBlue.G, ColorSkyBlue.B)
        ElseIf Value > 1000 And Value <= 1500 Then
            ColorA = Color.FromArgb(Alpha, ColorSkyBlue.R, ColorSkyBlue.G, ColorSkyBlue.B)
        ElseIf Value > 500 And Value <= 1000 Then
            ColorA = Color.FromArgb(Alpha, ColorWhite.R, ColorWhite.G, ColorWhite.B)
        ElseIf Value >= 0 And Value <= 500 Then
            ' Zero is white here because this last test includes 0. Math.Abs above has already
            ' removed negatives.
            ColorA = Color.FromArgb(Alpha, ColorWhite.R, ColorWhite.G, ColorWhite.B)
        End If

        ' Magnitudes over 10000 fall through every branch and return Color.Empty. Math.Abs throws
        ' OverflowException for Integer.MinValue before any test runs.
        Return ColorA
    End Function

End Class
