Option Strict On
Option Explicit On


''' <summary>
''' Generated wrapper over the resources embedded as Resource_MyPC. Regenerating from the .resx
''' replaces this file, so new images or icons belong in the .resx. All members are Shared, so no
''' instance is needed.
''' </summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
Friend Class Resource_MyPC
    
    ''' <summary>
    ''' Created on first use and then reused for every lookup; it is Nothing until ResourceManager
    ''' is first read.
    ''' </summary>
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    ''' <summary>
    ''' Nothing by default, in which case lookups follow the current thread's CurrentUICulture.
    ''' </summary>
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    ''' <summary>
    ''' Declared Friend so the class cannot be constructed outside this assembly; nothing in this
    ''' file creates an instance.
    ''' </summary>
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
    Friend Sub New()
        MyBase.New
    End Sub
    
    '<summary>
    '  Returns the cached ResourceManager instance used by this class.
    '</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            ' The check and the assignment are not locked, so two threads may each build a
            ' manager; the later one is kept and both read the same embedded data.
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                ' The base name must match the embedded resource name in this assembly; if it does
                ' not, every GetObject call below throws MissingManifestResourceException.
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Resource_MyPC", GetType(Resource_MyPC).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '<summary>
    '  Overrides the current thread's CurrentUICulture property for all
    '  resource lookups using this strongly typed resource class.
    '</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            ' Set this before reading any image or icon; objects already fetched keep the culture
            ' they were loaded with.
            resourceCulture = value
        End Set
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '</summary>
    Friend Shared ReadOnly Property Icon_Connect() As System.Drawing.Icon
        Get
            ' Every read repeats the lookup, so callers that need the same object across uses
            ' should keep their own reference.
            Dim obj As Object = ResourceManager.GetObject("Icon_Connect", resourceCulture)
            ' A name missing from the resources makes GetObject return Nothing, and CType passes
            ' Nothing through instead of throwing. An entry of another type throws
            ' InvalidCastException here.
            Return CType(obj,System.Drawing.Icon)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '</summary>
    Friend Shared ReadOnly Property Icon_Disconnect() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("Icon_Disconnect", resourceCulture)
            Return CType(obj,System.Drawing.Icon)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '</summary>
    Friend Shared ReadOnly Property Icon_Remote_Control() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("Icon_Remote_Control", resourceCulture)
            Return CType(obj,System.Drawing.Icon)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend Shared ReadOnly Property 닫기1() As System.Drawing.Bitmap
        Get
            ' The key string must equal the stored resource name exactly, including the Hangul
            ' characters; if the two differ, the getter returns Nothing.
            Dim obj As Object = ResourceManager.GetObject("닫기1", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend Shared ReadOnly Property 닫기2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("닫기2", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend Shared ReadOnly Property 닫기3() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("닫기3", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend Shared ReadOnly Property 메뉴_설정_이미지() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("메뉴_설정_이미지", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend Shared ReadOnly Property 상단배경() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("상단배경", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend Shared ReadOnly Property 이전크기1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("이전크기1", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend Shared ReadOnly Property 이전크기2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("이전크기2", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend Shared ReadOnly Property 이전크기3() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("이전크기3", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend Shared ReadOnly Property 최대화1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("최대화1", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend Shared ReadOnly Property 최대화2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("최대화2", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend Shared ReadOnly Property 최대화3() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("최대화3", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend Shared ReadOnly Property 최소화1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("최소화1", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend Shared ReadOnly Property 최소화2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("최소화2", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend Shared ReadOnly Property 최소화3() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("최소화3", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend Shared ReadOnly Property 취소() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("취소", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend Shared ReadOnly Property 취소_흐림() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("취소_흐림", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend Shared ReadOnly Property 타이틀바() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("타이틀바", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend Shared ReadOnly Property 확인() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("확인", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend Shared ReadOnly Property 확인_흐림() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("확인_흐림", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend Shared ReadOnly Property 환경설정() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("환경설정", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
End Class
