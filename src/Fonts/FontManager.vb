' Gives Windows Forms code Segoe UI fonts, falling back to installed fonts. On first use,
' SetupPrivateFonts loads up to four Segoe UI font files from a Fonts folder beside the executable
' into one shared PrivateFontCollection, unless the OS is NT-family Windows with major version 6
' or more, where nothing is loaded. Every GetFont overload funnels into the four-argument GetFont,
' which builds the font from a matching private family when one was loaded, otherwise from the
' family name alone. SegoeUIIfyAllControls walks a control tree and gives each control a Segoe UI
' font of the same size, style and unit.
Imports WF = System.Windows.Forms
Imports D = System.Drawing
Imports System.Drawing.Text
Imports System.Runtime.InteropServices
Imports System.IO
Imports MI = System.Runtime.InteropServices.Marshal

Namespace Fonts
    Public Class FontManager
        ''' <summary>
        ''' Set on the first SetupPrivateFonts call, so the folder is scanned at most once per
        ''' process, even when the result is Nothing.
        ''' </summary>
        Private Shared _PrivateFontsInitalized As Boolean
        Private Shared _PrivateCollection As PrivateFontCollection = Nothing

#Region "segoe UI"

        ''' <summary>
        ''' Read once when the class is first used; IsVista tests it on every call.
        ''' </summary>
        Private Shared osInfo As OperatingSystem = Environment.OSVersion

        Private Shared Function SetupPrivateFonts() As PrivateFontCollection
            If (_PrivateFontsInitalized) Then
                Return _PrivateCollection
            End If
            ' Set before the version check, so on NT 6 or later every later call returns the
            ' cached Nothing straight away.
            _PrivateFontsInitalized = True
            If (IsVista()) Then
                Return Nothing
            End If
           
            Dim regularFile As String = Path.Combine(CurrentFolder, "Fonts\segoeui.ttf")
            Dim boldFile As String = Path.Combine(CurrentFolder, "Fonts\segoeuib.ttf")
            Dim italicFile As String = Path.Combine(CurrentFolder, "Fonts\segoeuii.ttf")
            Dim boldItalicFile As String = Path.Combine(CurrentFolder, "Fonts\segoeuiz.ttf")

            _PrivateCollection = New PrivateFontCollection()
            ' Missing files are skipped, so the collection may hold fewer than four faces or none;
            ' an empty collection is still returned, and GetFont then finds no family and falls
            ' back to the name.
            If File.Exists(regularFile) Then _PrivateCollection.AddFontFile(regularFile)
            If File.Exists(boldFile) Then _PrivateCollection.AddFontFile(boldFile)
            If File.Exists(italicFile) Then _PrivateCollection.AddFontFile(italicFile)
            If File.Exists(boldItalicFile) Then _PrivateCollection.AddFontFile(boldItalicFile)
            Return _PrivateCollection
        End Function

        ''' <summary>
        ''' Recurses depth-first, changing each parent before its children; on NT 6 or later it
        ''' returns at once and leaves every font untouched.
        ''' </summary>
        Public Shared Sub SegoeUIIfyAllControls(ByVal control As WF.Control)
            If (IsVista()) Then
                'no need
                Return
            End If
            SegoeUIIfyControl(control)
            For Each child As WF.Control In control.Controls
                SegoeUIIfyAllControls(child)
            Next
        End Sub

        Private Shared Sub SegoeUIIfyControl(ByVal control As WF.Control)
            Dim newFont As D.Font = FontManager.SegoeUIIfyFont(control.Font)
            If newFont Is Nothing Then
                Return
            Else
                control.Font = newFont
            End If
        End Sub


        ''' <summary>
        ''' Accepts a font, returns a SegoeUIfied similat font.
        ''' </summary>
        Public Shared Function SegoeUIIfyFont(ByVal font As D.Font) As D.Font
            ' The size is kept in the font's own unit, so a 12-pixel font stays 12 px.
            Return GetFont("Segoe UI", font.Size, font.Style, font.Unit)
        End Function

        ' GetFont calls with 'preset' font and no need to pass in a family.
        Public Shared Function GetFont(ByVal base As D.Font, ByVal size As Single) As D.Font
            ' The unit here is points rather than base.Unit, so a size of 12 means 12 pt even if
            ' base was measured in pixels.
            Return GetFont(base.Name, size, base.Style, D.GraphicsUnit.Point)
        End Function

        Public Shared Function GetFont(ByVal base As D.Font, ByVal style As D.FontStyle) As D.Font
            Return GetFont(base.Name, base.Size, style, base.Unit)
        End Function

        ' Same as other calls but with family name specified
        Public Shared Function GetFont(ByVal name As String, ByVal size As Single) As D.Font
            Return GetFont(name, size, D.FontStyle.Regular, D.GraphicsUnit.Point)
        End Function

        Public Shared Function GetFont(ByVal size As Single, ByVal style As D.FontStyle) As D.Font
            Return GetFont("Segoe UI", size, style, D.GraphicsUnit.Point)
        End Function

        Public Shared Function GetFont(ByVal fontFamily As D.FontFamily, ByVal size As Single) As D.Font
            Return GetFont(fontFamily.Name, size, D.FontStyle.Regular, D.GraphicsUnit.Point)
        End Function

        Public Shared Function GetFont(ByVal fontFamily As D.FontFamily, ByVal size As Single, ByVal style As D.FontStyle) As D.Font
            Return GetFont(fontFamily.Name, size, style, D.GraphicsUnit.Point)
        End Function

        Public Shared Function GetFont(ByVal fontFamily As String, ByVal size As Single, ByVal style As D.FontStyle, ByVal unit As D.GraphicsUnit) As D.Font
            If SetupPrivateFonts() Is Nothing Then
                Return New D.Font(fontFamily, size, style, unit)
            End If
            If IsVista() Then
                Return New D.Font(fontFamily, size, style, unit)
            End If

            ' We can't load a private font if we can't find the collection...
            If _PrivateCollection Is Nothing Then
                Return New D.Font(fontFamily, size, style, unit)
            End If

            ' now see if we have this specific font loaded...
            Dim founditem As D.FontFamily = Nothing
            ' Names are compared with =, so only a request whose family name matches a loaded
            ' face, such as "Segoe UI", uses the private file.
            For Each item As D.FontFamily In _PrivateCollection.Families
                If item.Name = fontFamily Then
                    founditem = item
                    Exit For
                End If
            Next

            If founditem Is Nothing Then
                Return New D.Font(fontFamily, size, style, unit)
            Else
                Return New D.Font(founditem, size, style, unit)
            End If
        End Function

        ''' <summary>
        ''' Folder holding the running executable, taken from Application.ExecutablePath; the
        ''' private font paths are built under it.
        ''' </summary>
        Private Shared ReadOnly Property CurrentFolder As String
            Get
                Dim f As New FileInfo(WF.Application.ExecutablePath)
                Return f.Directory.FullName
            End Get
        End Property

        Private Shared Function IsVista() As Boolean
            ' True for NT-family Windows with major version 6 or more; any other platform returns
            ' False and gets the private fonts.
            Return (osInfo.Platform = PlatformID.Win32NT AndAlso osInfo.Version.Major >= 6)
        End Function

#End Region
    End Class


End Namespace
