''' <summary>
''' Plain record for one girder. Each property only wraps its backing field, with no checks or
''' conversions.
''' </summary>
Public Class GirderFKModel
    ''' <summary>
    ''' Integer fields without an initializer start at 0 by the language default, so a new record
    ''' reads 0 for ID, PID and the size fields until they are set, and an unset value cannot be
    ''' told apart from an assigned 0.
    ''' </summary>
    Private _id As Integer
    Private _pid As Integer
    Private _girdernum As Integer
    Private _width As Integer
    Private _height As Integer
    Private _starttop As Integer
    Private _endtop As Integer
    ''' <summary>
    ''' A1, A2 and A4 keep whole numbers only. If a caller converts a fractional value with CInt
    ''' before assigning it, VB rounds halves to even, so 2.5 is stored as 2 and 3.5 as 4.
    ''' </summary>
    Private _a1 As Integer
    Private _a2 As Integer
    ''' <summary>
    ''' A3 alone keeps fractional values; the other numeric fields are Integer.
    ''' </summary>
    Private _a3 As System.Double
    Private _a4 As Integer
    ''' <summary>
    ''' Girderlenth is a whole-number Integer, while the left and right lengths further down are
    ''' held as text.
    ''' </summary>
    Private _girderlenth As Integer
    ''' <summary>
    ''' String fields start as empty strings, so reading one before assignment gives "" rather than
    ''' Nothing. Setters still accept Nothing.
    ''' </summary>
    Private _toptcstell As String = ""
    Private _leftsteel As String = ""
    Private _centersteel As String = ""
    Private _jlsteel As String = ""
    Private _rightsteel As String = ""
    Private _bottomtcstell As String = ""
    Private _bottomsteel As String = ""
    Private _sidesteel As String = ""
    Private _isthrough As String = ""
    Private _tiepiece As String = ""
    Private _hooppj As String = ""
    Private _limbNum As String = ""
    ''' <summary>
    ''' These two length fields are Strings, unlike Girderlenth and Retainedlentgh. Nothing here
    ''' parses them, so "1200" and "1200 " stay as two different stored values.
    ''' </summary>
    Private _leftencryptlentgh As String = ""
    Private _rightencryptlentgh As String = ""
    Private _leftencryptpj As String = ""
    Private _rightencryptpj As String = ""
    ''' <summary>
    ''' Secondwidth is held as text and starts at "0", unlike the other string fields, which start
    ''' empty.
    ''' </summary>
    Private _secondwidth As String = "0"
    ''' <summary>
    ''' SecondNum is an Integer starting at 0, while its companion Secondwidth is text starting at
    ''' "0". Both read as zero on a new instance, but they are compared and updated in different
    ''' types.
    ''' </summary>
    Private _secondNum As Integer
    Private _additionhoop As String = ""
    Private _hangsteel As String = ""
    ''' <summary>
    ''' Ysteellen and Ysteelhight are Integers starting at 0, while the related Yasteel field below
    ''' is text.
    ''' </summary>
    Private _ysteellen As Integer
    Private _ysteelhight As Integer
    Private _addsteel As String = ""
    Private _addhoop As String = ""
    Private _yasteel As String = ""
    Private _diansteel As String = ""
    Private _jiaosteel As String = ""
    ''' <summary>
    ''' Retainedlentgh is an Integer, while the encrypt lengths above are strings.
    ''' </summary>
    Private _retainedlentgh As Integer
    Private _updateId As Integer
    ''' <summary>
    ''' isEdit is a public field starting at 0, outside the property pattern.
    ''' </summary>
    Public isEdit As Integer = 0
    ''' <summary>
    ''' Leftbpt starts as Nothing while Leftebt starts empty, so code reading them must check each
    ''' for Nothing separately.
    ''' </summary>
    Public Leftbpt As String = Nothing
    ''' <summary>
    ''' Leftebt starts as "" while its right-hand counterpart Rightebt starts as Nothing. A check
    ''' such as `Rightebt.Length` on a new instance throws, but the same check on Leftebt returns 0.
    ''' </summary>
    Public Leftebt As String = ""
    ''' <summary>
    ''' LeftType starts at 0 and RightType at 1, so the two sides differ on a new instance.
    ''' </summary>
    Public LeftType As Integer = 0
    ''' <summary>
    ''' Rightbpt, Rightebt, objbpt and objebt all start as Nothing.
    ''' </summary>
    Public Rightbpt As String = Nothing
    Public Rightebt As String = Nothing
    ''' <summary>
    ''' Callers that branch on these type fields see different values per side on a fresh record:
    ''' left is 0 and right is 1.
    ''' </summary>
    Public RightType As Integer = 1
    ''' <summary>
    ''' objbpt and objebt have no left or right prefix and are never read or written by any member
    ''' in this class.
    ''' </summary>
    Public objbpt As String = Nothing
    Public objebt As String = Nothing
    ''' <summary>
    ''' Element ids start at 0 until assigned.
    ''' </summary>
    Public LeftEleId As Integer = 0
    ''' <summary>
    ''' These public fields sit outside the property pattern, so they are set directly with no
    ''' setter in between.
    ''' </summary>
    Public RightEleId As Integer = 0
    ''' <summary>
    ''' ID and PID are plain integers; nothing here checks that they match other records.
    ''' </summary>
    Public Property ID As Integer
        Get
            Return _id
        End Get
        Set(value As Integer)
            _id = value
        End Set
    End Property
    ''' <summary>
    ''' PID is stored exactly as given, so a 0, a negative value or a duplicate is kept unchanged.
    ''' </summary>
    Public Property PID As Integer
        Get
            Return _pid
        End Get
        Set(value As Integer)
            _pid = value
        End Set
    End Property
    ''' <summary>
    ''' Girdernum is an Integer starting at 0, and any Integer, including a negative one, is
    ''' accepted.
    ''' </summary>
    Public Property Girdernum As Integer
        Get
            Return _girdernum
        End Get
        Set(value As Integer)
            _girdernum = value
        End Set
    End Property
    ''' <summary>
    ''' Width and Height are whole numbers, and nothing here keeps them positive or relates one to
    ''' the other.
    ''' </summary>
    Public Property Width As Integer
        Get
            Return _width
        End Get
        Set(value As Integer)
            _width = value
        End Set
    End Property
    Public Property Height As Integer
        Get
            Return _height
        End Get
        Set(value As Integer)
            _height = value
        End Set
    End Property
    ''' <summary>
    ''' Starttop and Endtop are kept independently, and nothing here ensures that one is above or
    ''' below the other.
    ''' </summary>
    Public Property Starttop As Integer
        Get
            Return _starttop
        End Get
        Set(value As Integer)
            _starttop = value
        End Set
    End Property
    Public Property Endtop As Integer
        Get
            Return _endtop
        End Get
        Set(value As Integer)
            _endtop = value
        End Set
    End Property
    ''' <summary>
    ''' The A1–A4 getters and setters do no rounding. Only A3 keeps a fraction, so an expression
    ''' like `A1 + A3` widens to Double.
    ''' </summary>
    Public Property A1 As Integer
        Get
            Return _a1
        End Get
        Set(value As Integer)
            _a1 = value
        End Set
    End Property
    Public Property A2 As Integer
        Get
            Return _a2
        End Get
        Set(value As Integer)
            _a2 = value
        End Set
    End Property
    ''' <summary>
    ''' A3 returns the exact Double assigned, so setting it to 2.5 reads back 2.5, and NaN or
    ''' Infinity are kept as well.
    ''' </summary>
    Public Property A3 As System.Double
        Get
            Return _a3
        End Get
        Set(value As System.Double)
            _a3 = value
        End Set
    End Property
    Public Property A4 As Integer
        Get
            Return _a4
        End Get
        Set(value As Integer)
            _a4 = value
        End Set
    End Property
    Public Property Girderlenth As Integer
        Get
            Return _girderlenth
        End Get
        Set(value As Integer)
            _girderlenth = value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns whatever was last assigned. After `Toptcstell = Nothing` it returns
    ''' Nothing, so the empty-string start value holds only until the first assignment.
    ''' </summary>
    Public Property Toptcstell As String
        Get
            Return _toptcstell
        End Get
        Set(value As String)
            _toptcstell = value
        End Set
    End Property
    Public Property Leftsteel As String
        Get
            Return _leftsteel
        End Get
        Set(value As String)
            _leftsteel = value
        End Set
    End Property
    Public Property Centersteel As String
        Get
            Return _centersteel
        End Get
        Set(value As String)
            _centersteel = value
        End Set
    End Property
    Public Property JLSteel As String
        Get
            Return _jlsteel
        End Get
        Set(value As String)
            _jlsteel = value
        End Set
    End Property
    Public Property Rightsteel As String
        Get
            Return _rightsteel
        End Get
        Set(value As String)
            _rightsteel = value
        End Set
    End Property
    Public Property Bottomtcstell As String
        Get
            Return _bottomtcstell
        End Get
        Set(value As String)
            _bottomtcstell = value
        End Set
    End Property
    Public Property Bottomsteel As String
        Get
            Return _bottomsteel
        End Get
        Set(value As String)
            _bottomsteel = value
        End Set
    End Property
    Public Property Sidesteel As String
        Get
            Return _sidesteel
        End Get
        Set(value As String)
            _sidesteel = value
        End Set
    End Property
    ''' <summary>
    ''' Isthrough is held as free text, not as a Boolean, so values like "1", "True" or "Y" are all
    ''' stored as given with no normalization.
    ''' </summary>
    Public Property Isthrough As String
        Get
            Return _isthrough
        End Get
        Set(value As String)
            _isthrough = value
        End Set
    End Property
    Public Property Tiepiece As String
        Get
            Return _tiepiece
        End Get
        Set(value As String)
            _tiepiece = value
        End Set
    End Property
    Public Property Hooppj As String
        Get
            Return _hooppj
        End Get
        Set(value As String)
            _hooppj = value
        End Set
    End Property
    ''' <summary>
    ''' LimbNum is a count-like field stored as a String, so callers must convert it before doing
    ''' any arithmetic on it.
    ''' </summary>
    Public Property LimbNum As String
        Get
            Return _limbNum
        End Get
        Set(value As String)
            _limbNum = value
        End Set
    End Property
    Public Property Leftencryptlentgh As String
        Get
            Return _leftencryptlentgh
        End Get
        Set(value As String)
            _leftencryptlentgh = value
        End Set
    End Property
    Public Property Rightencryptlentgh As String
        Get
            Return _rightencryptlentgh
        End Get
        Set(value As String)
            _rightencryptlentgh = value
        End Set
    End Property
    Public Property Leftencryptpj As String
        Get
            Return _leftencryptpj
        End Get
        Set(value As String)
            _leftencryptpj = value
        End Set
    End Property
    Public Property Rightencryptpj As String
        Get
            Return _rightencryptpj
        End Get
        Set(value As String)
            _rightencryptpj = value
        End Set
    End Property
    ''' <summary>
    ''' Stored as text, so callers must parse it before using it as a number.
    ''' </summary>
    Public Property Secondwidth As String
        Get
            ' On a new instance this returns "0", which Integer.Parse turns into 0. After
            ' `Secondwidth = ""` or `Nothing`, parsing fails instead.
            Return _secondwidth
        End Get
        Set(value As String)
            _secondwidth = value
        End Set
    End Property
    ''' <summary>
    ''' SecondNum is a plain Integer, with no link kept between it and Secondwidth.
    ''' </summary>
    Public Property SecondNum As Integer
        Get
            Return _secondNum
        End Get
        Set(value As Integer)
            _secondNum = value
        End Set
    End Property
    Public Property Additionhoop As String
        Get
            Return _additionhoop
        End Get
        Set(value As String)
            _additionhoop = value
        End Set
    End Property
    Public Property Hangsteel As String
        Get
            Return _hangsteel
        End Get
        Set(value As String)
            _hangsteel = value
        End Set
    End Property
    ''' <summary>
    ''' Ysteellen returns 0 until it is set, and nothing here checks it against Girderlenth.
    ''' </summary>
    Public Property Ysteellen As Integer
        Get
            Return _ysteellen
        End Get
        Set(value As Integer)
            _ysteellen = value
        End Set
    End Property
    Public Property Ysteelhight As Integer
        Get
            Return _ysteelhight
        End Get
        Set(value As Integer)
            _ysteelhight = value
        End Set
    End Property
    Public Property Addsteel As String
        Get
            Return _addsteel
        End Get
        Set(value As String)
            _addsteel = value
        End Set
    End Property
    Public Property Addhoop As String
        Get
            Return _addhoop
        End Get
        Set(value As String)
            _addhoop = value
        End Set
    End Property
    Public Property Yasteel As String
        Get
            Return _yasteel
        End Get
        Set(value As String)
            _yasteel = value
        End Set
    End Property
    Public Property Diansteel As String
        Get
            Return _diansteel
        End Get
        Set(value As String)
            _diansteel = value
        End Set
    End Property
    Public Property Jiaosteel As String
        Get
            Return _jiaosteel
        End Get
        Set(value As String)
            _jiaosteel = value
        End Set
    End Property
    ''' <summary>
    ''' Retainedlentgh is an Integer whose 0 default means unset unless a caller assigns it.
    ''' </summary>
    Public Property Retainedlentgh As Integer
        Get
            Return _retainedlentgh
        End Get
        Set(value As Integer)
            _retainedlentgh = value
        End Set
    End Property
    ''' <summary>
    ''' UpdateId starts at 0 and is changed only by assignment.
    ''' </summary>
    Public Property UpdateId As Integer
        Get
            Return _updateId
        End Get
        Set(value As Integer)
            ' UpdateId is a plain integer with no increment logic, so it does not track changes
            ' unless a caller sets it. Because isEdit is a separate public field, neither one
            ' updates the other.
            _updateId = value
        End Set
    End Property
End Class
