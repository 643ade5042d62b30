Imports ext = vpwidget.globalext

Imports vplib.Globals

'strings(0):status of system
'0: cursorx
'1: cursory
'2: ch0
'3: ch1
'4: ch[cntp1]
'5: ch[0].choffset
'6: ch[1].choffset

Public Enum statt As Integer
    ''' <summary>
    ''' Values are positions in the status strings, so existing numbers must not change; 7 to 10
    ''' extend the list above.
    ''' </summary>
    cursorx = 0
    cursory = 1
    ch0 = 2
    ch1 = 3
    chsel = 4
    ch0prop = 5
    ch1prop = 6
    rate = 7
    trig = 8
    label = 9
    label2 = 10
    ' The status widget's names for the same positions.
    XY_x = cursorx
    XY_y = cursory
    chStat1 = ch0
    chStat2 = ch1
    chstat = chsel
    NameCh1 = ch0prop
    NameCh2 = ch1prop
    timeBase = rate
    trigpos = trig
    mmamode = label
End Enum

''' <summary>
''' Layout mirrors the native OpenCV IplImage; field order and sizes must match for marshalling, and
''' IntPtr fields make the size differ between 32 and 64 bit processes.
''' </summary>
Public Structure IplImage
    Public nSize As Integer ' sizeof(IplImage)
    Public ID As Integer    ' version (=0)
    Public nChannels As Integer     ' Most of OpenCV functions support 1,2,3 or 4 channels 
    Public alphaChannel As Integer  ' Ignored by OpenCV 
    Public depth As Integer        ' Pixel depth in bits: IPL_DEPTH_8U, IPL_DEPTH_8S,               IPL_DEPTH_16S,     IPL_DEPTH_32S,     IPL_DEPTH_32F,            IPL_DEPTH_64F 
    Public colorModel As Integer   ' Ignored by OpenCV 
    Public channelSeq As Integer   ' ditto 
    Public dataOrder As Integer    ' 0 - interleaved color channels, 1 - separate color channels. cvCreateImage can only create interleaved images 
    Public origin As Integer       ' 0 - top-left origin, 1 - bottom-left origin (Windows bitmaps style) 
    Public align As Integer        ' Alignment of image rows (4 or 8). OpenCV ignores this and uses widthStep instead. 
    Public width As Integer        ' Image width in pixels 
    Public height As Integer       ' Image height in pixels 
    Public roi As IntPtr           ' Region Of Interest (ROI). If not NULL, only this image region will be processed. 
    Public maskroi As IntPtr     ' Must be NULL in OpenCV 
    Public imageid As IntPtr     ' Must be NULL in OpenCV 
    Public tileinfo As IntPtr    ' Must be NULL in OpenCV 
    Public imageSize As Integer    ' Image data size in bytes (==image-height * image-widthStep filed below) 
    Public imagedata As IntPtr     ' Pointer to aligned image data 
    Public widthStep As Integer    ' Size of aligned image row in bytes 
    Public BorderMode As Integer   ' Ignored by OpenCV 
    ''' <summary>
    ''' Three extra Integers flatten the four-element BorderMode array in place, keeping later
    ''' offsets right.
    ''' </summary>
    Public bm1, bm2, bm3 As Integer 'for borderMode[4]
    Public BorderConst As Integer  ' Ditto 
    ''' <summary>
    ''' Same flattening for the four-element BorderConst array.
    ''' </summary>
    Public bc1, bc2, bc3 As Integer 'for BorderContest[4]
    Public imageDataOrigin As IntPtr     ' Pointer to very origin of image data (needed for de-allocating memory) 
End Structure
