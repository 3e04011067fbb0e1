' Declares the fields for a Windows Forms window. The controls include a GMap.NET map with an
' overlay, several ListViews with two column sorters, rich text boxes, picture boxes and menu
' items. Plain Dim fields hold shared state that persists between events: strings, counters,
' flags, coordinates as both Single and Double, bitmaps, and the plane and waypoint lists. None of
' these fields is given a value here, so each starts at its type's default: Nothing, False or 0.
Imports System.Drawing.Bitmap
Imports System.Drawing.Imaging
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO.Compression
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.MapProviders

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Container of the kind the Windows Forms designer uses for non-visual components. It is
    ''' Nothing until something assigns it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each name before an As clause takes that clause's type, so the first six fields are String
    ''' and only tabs is Integer. Strings start as Nothing rather than "". Calling String methods on
    ''' them throws, but VB concatenation and the = "" test both treat Nothing as empty.
    ''' </summary>
    Dim _logData, cur_dir, curf, txt, callsign, reply As String, tabs As Integer
    Dim ImportPending, oldlog As Boolean
    Dim _lastListCount As Long, destin As String, printline As Integer
    Dim scnt As Integer
    Dim _searchActive As Boolean
    Dim ptyp As Integer
    Dim gsx_text, ofp As String
    Dim yescols As Boolean
    Dim _appDataPath As String
    Dim _menuSource As Integer
    Dim dest, dept As String
    Dim newplane As Boolean
    ''' <summary>
    ''' An array declared without bounds is Nothing until it is assigned or given bounds with ReDim.
    ''' Calling UBound or Length on it before then throws.
    ''' </summary>
    Dim _recentFiles() As String
    ''' <summary>
    ''' Each Bitmap field owns a GDI+ image. Code that replaces one should Dispose the old image,
    ''' because otherwise the image is freed only when the garbage collector finalizes it.
    ''' </summary>
    Dim BarChartBitmap, LegendBitmap As System.Drawing.Bitmap
    Dim ap_latlon As String
    Dim start24, parking As String
    Dim yatc, xatc As Single
    Dim SimBriefWaypoints As String
    Dim logdat As String
    Dim backspaced As Boolean
    Dim _logText, airports As String
    Dim SecondaryChartBitmap As System.Drawing.Bitmap
    Dim curx, cury As Single
    Dim wpbat, whbat As String
    Dim loglength As Long
    Dim aprad As String
    Dim RouteChartBitmap As System.Drawing.Bitmap
    Dim WaypointFlightList As String
    Dim plat2, plon2 As Single
    Dim scrnx, scrny, mapzoom, plang, _runwayHeading As Integer
    Dim xtile, ytile As Integer
    Dim pthenv As String
    Dim symalt As String
    Dim _newFlight As Boolean
    Dim instr_count, speech_count, atis_count As Integer
    ''' <summary>
    ''' Single keeps about 7 significant digits. For values between 32 and 64, the step between
    ''' adjacent Singles is about 3.8e-6, roughly 0.4 m of latitude.
    ''' </summary>
    Dim plat, plon As Single
    Dim has_map As Boolean
    Dim maptp As Byte
    Dim call_sign As String
    Dim lastx As Single, lasty As Single
    Dim busy As Boolean
    Dim nwmp As Boolean
    Dim callnmb As String
    Dim deprt As Byte
    Dim maxh As Long
    Dim SelectedListIndex As Integer
    Dim wppnts, airports_dat, airlines_dat As String
    Dim apdat, _lastOcs As String
    Dim drg As Boolean
    Dim msx, msy As Integer
    ''' <summary>
    ''' Double keeps about 15 to 16 significant digits. Differences between close bounds, such as
    ''' 51.4701 − 51.4700 = 0.0001, therefore come out almost exactly. In Single they would carry
    ''' error near the 3.8e-6 step.
    ''' </summary>
    Dim delta_lon, delta_lat, maxxlon, minylat, minxlon, maxylat As Double
    Dim freq As String
    Dim _fileSizeBytes As Long
    Dim traffic As String
    Dim _lastCallsign As String
    Dim _columnSet As Integer, _colorFilter As String
    Dim _logVersion As Integer, _stripPattern As String
    Dim gdec As Boolean
    Dim _airportCode As String
    Dim enroute As Integer
    Dim bmp As System.Drawing.Bitmap
    Dim PhotoThumbnailBitmap As System.Drawing.Bitmap
    Dim exp As Boolean
    Dim _searchStart As Long
    Dim _runwayHeading2 As Single
    Dim TrafficPhotoBitmap As Bitmap
    Dim _flightPlan As String
    Dim SimBriefImageBitmap, LargePhotoBitmap As System.Drawing.Bitmap
    Dim pth_sim As String
    Dim sima As Integer
    Dim sim_txt As String
    Dim scrntraf As Boolean
    ''' <summary>
    ''' Starts at DateTime.MinValue. The first time this field is subtracted from the current time,
    ''' the resulting span covers the whole calendar rather than zero.
    ''' </summary>
    Dim lastClickTime As DateTime
    Dim reg2 As String
    Dim curalt As Integer
    Dim curspd As Integer
    Dim mapid As Integer
    Dim not_bold As Boolean
    ''' <summary>
    ''' With WithEvents, assigning a new control to the field moves any Handles-clause handlers from
    ''' the old instance to the new one. Setting it to Nothing detaches them.
    ''' </summary>
    Friend WithEvents ArrivalList As ListView
    Friend WithEvents DepartureList As ListView
    Friend WithEvents Button11 As Button
    Dim maxlona, maxlata, minlona, minlata As Single
    Friend WithEvents Label22 As Label
    Friend WithEvents PictureBox5 As PictureBox
    Friend WithEvents CheckBox9 As CheckBox
    Dim trafdst, trafdep As String
    Friend WithEvents CheckBox10 As CheckBox

    Friend WithEvents TabPage11 As TabPage
    Friend WithEvents Button12 As Button
    Friend WithEvents ListBox2 As ListBox
    Dim MapSnapshot As Bitmap
    Friend WithEvents Label18 As Label
    Dim perr As Boolean
    Friend WithEvents PictureBox7 As PictureBox
    Friend WithEvents ListBox5 As ListBox
    Friend WithEvents Button15 As Button
    Friend WithEvents Button14 As Button
    Friend WithEvents TextBox7 As TextBox
    Friend WithEvents Button16 As Button
    Friend WithEvents TextBox8 As TextBox
    Friend WithEvents Button18 As Button
    Friend WithEvents Button17 As Button
    Friend WithEvents Button13 As Button
    Friend WithEvents Button19 As Button
    Friend WithEvents Button20 As Button
    Friend WithEvents Button21 As Button
    Friend WithEvents Button22 As Button
    Friend WithEvents CheckBox11 As CheckBox
    Friend WithEvents FlightsimtoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Dim _atisRowCount As Integer
    Dim info As String
    Friend WithEvents TabPage12 As System.Windows.Forms.TabPage
    Friend WithEvents GMapControl1 As GMap.NET.WindowsForms.GMapControl
    ''' <summary>
    ''' GMap.NET draws an overlay's markers only after the overlay is added to the control's
    ''' Overlays collection. Until it is created, this field is Nothing.
    ''' </summary>
    Dim overlayFR As GMap.NET.WindowsForms.GMapOverlay
    ''' <summary>
    ''' Both lists are Nothing until constructed with New, so an Add or For Each on them before that
    ''' throws NullReferenceException.
    ''' </summary>
    Dim planes As List(Of Plane)
    Dim wplist As List(Of Waypoint)
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents AllFlightsList As System.Windows.Forms.ListView
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents ItemListView As System.Windows.Forms.ListView
    Friend WithEvents MapStyleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenstreetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpencycleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Despite its name, this field is a RichTextBox, so it supports Rtf content and per-selection
    ''' formatting that the TextBox fields lack.
    ''' </summary>
    Friend WithEvents textbox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents RichTextOutput As System.Windows.Forms.RichTextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem13 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem14 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem15 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem16 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ToolStripMenuItem17 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents PictureBox9 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox10 As System.Windows.Forms.PictureBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage13 As System.Windows.Forms.TabPage
    Friend WithEvents GsxRichTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button9 As Button
    Friend WithEvents ListBox1 As ListBox
    Friend WithEvents PictureBox11 As System.Windows.Forms.PictureBox
    Friend WithEvents Label33 As Label
    Friend WithEvents Label32 As Label
    Friend WithEvents ListBox3 As ListBox
    Friend WithEvents SeeAllErrorsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem18 As ToolStripMenuItem
    Dim lvwColumnSorter As ListViewColumnSorter
    Dim lvwFlightsSorter As ListViewColumnSorter
    Friend WithEvents CSVToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents GSXMapperToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents CheckBox5 As CheckBox
    Friend WithEvents CheckBox7 As CheckBox
End Class
