''' <summary>
''' Holds the product's release settings as shared fields that the purchase-link and registration
''' code read. These are company and registry names for key paths, vendor, product and link IDs for
''' checkout URLs, and two identifier strings passed into registration checks. The private
''' constructor prevents instances. The five URL properties return public backing fields, so writes
''' to those fields show through the properties.
''' </summary>
Public NotInheritable Class ReleaseInfo
    Private Sub New()
    End Sub

    Public Shared _productHelp As String = "http://www.drabeto.com/total-video-converter.html"
    Public Shared _productPage As String = "http://www.drabeto.com/total-video-converter.html"
    Public Shared _releaseURL As String = "http://www.drabeto.com/total-video-converter.html"
    Public Shared _supportURL As String = "http://www.drabeto.com/support.html"
    Public Shared _upgradeURL As String = "http://www.drabeto.com/total-video-converter.html"

    Public Shared CompanyName As String = "Drabeto"
    Public Shared CreateTime As String = "11/20/13"
    Public Shared DefaultProfileID As Integer = 121
    Public Shared AsemSoft As String = "001200100013"
    ''' <summary>
    ''' Pairs of description and pattern are separated by |, the layout of a Windows Forms file
    ''' dialog filter. ToLower runs once at type initialization, so every description and pattern,
    ''' including *.AU, ends up lowercase.
    ''' </summary>
    Public Shared FileTypes As String = "All Supported Video Formats(*.pvr;*.3g2;*.3gp;*.asf;*.mov;*.vob;*.mpg;*.wmv;*.flv;*.avi;*.rm;*.rmvb;*.mp4;*.aac;*.ac3;*.aiff;*.amr;*.ape;*.flac;*.mp3;*.mp2;*.wav;*.mka;*.ra;*.ogg;*.ogv;*.wma;*.mkv;*.mts;*.m2ts;*.tp;*.ts;*.mxf;*.mod;*.tod;*.f4v;*.webm;*.dv;*.m4a;*.trp;*.mpeg;*.m2t;*.m4v;*.aif;*.mvi;*.wtv;*.f4f;*.m4r;*.m4r;*.dat;*.r3d;*.bik;*.ogm;*.asx;*.wv;*.tta;*.tak;*.shn;*.dts;*.caf;*.m4b;*.mpc;*.mka;*.qcp;*.amr;*.awb;*.voc;*.m4r;*.vox)|*.pvr;*.3g2;*.3gp;*.asf;*.mov;*.vob;*.mpg;*.wmv;*.flv;*.avi;*.rm;*.rmvb;*.mp4;*.aac;*.ac3;*.aiff;*.amr;*.ape;*.flac;*.mp3;*.mp2;*.wav;*.mka;*.ra;*.ogg;*.ogv;*.wma;*.mkv;*.mts;*.m2ts;*.tp;*.ts;*.mxf;*.mod;*.tod;*.f4v;*.webm;*.dv;*.m4a;*.trp;*.mpeg;*.m2t;*.m4v;*.aif;*.mvi;*.wtv;*.f4f;*.m4r;*.m4r;*.dat;*.r3d;*.bik;*.ogm;*.asx;*.wv;*.tta;*.tak;*.shn;*.dts;*.caf;*.m4b;*.mpc;*.mka;*.qcp;*.amr;*.awb;*.voc;*.m4r;*.vox|Mobile iPhone 3GP files(*.3gp;*.3g2)|*.3gp;*.3g2|QuickTime Files(*.mov)|*.mov|DVD VOB Files(*.vob)|*.vob|MPG/MPEG2(*.mpg)|*.mpg|Windows Media Video(*.asf;*.wtv;*.mvi;*.wmv)|*.asf;*.wtv;*.mvi;*.wmv|Flash Video Files(*.flv)|*.flv|Windows AVI Video Files(*.avi)|*.avi|Real Media File(*.rm;*.rmvb)|*.rm;*.rmvb|MPEG4 Files(*.mp4)|*.mp4|MKV Files(*.mkv)|*.mkv|DV Files(*.dv)|*.dv|Canon powershot recording files(*.mvi)|*.mvi|Red digital camera recording files(*.r3d)|*.r3d|signal recording and playback media files(*.dat)|*.dat|Bink video files(*.bik)|*.bik|ogg vorbis files(*.ogm)|*.ogm|advanced stream redirector files(*.asx)|*.asx|Adobe's fragmented files(*.f4f)|*.f4f|lossless audio formats(*.flac;*.ogg;*.ape;*.wv;*.tta;*.tak;*.shn;*.aiff;*.wav;*.AU)|*.flac;*.ogg;*.ape;*.wv;*.tta;*.tak;*.shn;*.aiff;*.wav;*.AU|lossy audio formats(*.mp3;*.mp2;*.wma;*.ac3;*.aac;*.dts;*.ra;*.caf;*.m4b;*.mpc;*.mka;*.m4r;*.qcp;*.amr;*.awb;*.voc;*.vox;*.m4a)|*.mp3;*.mp2;*.wma;*.ac3;*.aac;*.dts;*.ra;*.caf;*.m4b;*.mpc;*.mka;*.m4r;*.qcp;*.amr;*.awb;*.voc;*.vox;*.m4a|All Files(*.*)|*.*".ToLower()
    ''' <summary>
    ''' BuyInfo.getBuyNowUrl puts this before the timestamp in every generated link id; an empty
    ''' value leaves only the timestamp.
    ''' </summary>
    Public Shared LinkID As String = "is-sw-1-214_drabetocom"
    Public Shared ProductID As String = "1"
    Public Shared ProductName As String = "Total Video Converter"
    ''' <summary>
    ''' BuyInfo compares this with Cus to choose the direct checkout link over the registry lookup.
    ''' </summary>
    Public Shared ProductType As String = "Pro"
    ''' <summary>
    ''' Names the registry subkey for the stored buy URL and install name, while KeyPath uses
    ''' ProductName instead.
    ''' </summary>
    Public Shared RegistryName As String = "Total Video Converter"
    Public Shared VendorID As String = "41948"
    Public Shared Version As String = "2.1.4"
    Public Shared VersionType As String = "Std"
    ''' <summary>
    ''' Passed with AsemSoft into the RegistrationInfo built by RegistInfo.CheckRegister.
    ''' </summary>
    Public Shared wEbCAmFORwiN As String = "01230511010905010118010601200110012101080123011701010220"

    Public Shared IsRegnow As Boolean = True

    Public Shared KeyName_License As String = "License"
    Public Shared KeyName_Regname As String = "regname"
    ''' <summary>
    ''' Evaluated once from CompanyName and ProductName when the type initializes, after both fields
    ''' above; later changes to either do not update it.
    ''' </summary>
    Public Shared KeyPath As String = "Software\" & CompanyName & "\" & ProductName & "\reg"

    ''' <summary>
    ''' Read-only only at the property level, since the backing field is public and writable.
    ''' </summary>
    Public Shared ReadOnly Property ProductHelp() As String
        Get
            Return _productHelp
        End Get
    End Property
    Public Shared ReadOnly Property ProductPage() As String
        Get
            Return _productPage
        End Get
    End Property
    Public Shared ReadOnly Property ReleaseURL() As String
        Get
            Return _releaseURL
        End Get
    End Property
    Public Shared ReadOnly Property SupportURL() As String
        Get
            Return _supportURL
        End Get
    End Property
    Public Shared ReadOnly Property UpgradeURL() As String
        Get
            Return _upgradeURL
        End Get
    End Property
End Class
