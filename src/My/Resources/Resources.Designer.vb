Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("UIElements.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Click "Add Character(s)" in 'Search Criteria' to specify characters, then click "OK" to run the search..
        '''</summary>
        Friend ReadOnly Property ClickToShowChars() As String
            Get
                Return ResourceManager.GetString("ClickToShowChars", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Due to troubles drawing all characters at once,  glyphs will appear in the first few rows in this frame. Later glyphs can be seen by scrolling down in frame:.
        '''</summary>
        Friend ReadOnly Property LargeCharsetPart1() As String
            Get
                Return ResourceManager.GetString("LargeCharsetPart1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Due to size of character set, glyphs may not be drawn using this feature..
        '''</summary>
        Friend ReadOnly Property LargeCharsetPart2() As String
            Get
                Return ResourceManager.GetString("LargeCharsetPart2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Due to the large character set, glyphs may not be drawn using this feature..
        '''</summary>
        Friend ReadOnly Property LargeCharsetTitle() As String
            Get
                Return ResourceManager.GetString("LargeCharsetTitle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Loading Iterator.........
        '''</summary>
        Friend ReadOnly Property LoadingChars() As String
            Get
                Return ResourceManager.GetString("LoadingChars", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No Characters In Selected Range Found in Font:.
        '''</summary>
        Friend ReadOnly Property NoCharacters() As String
            Get
                Return ResourceManager.GetString("NoCharacters", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Resizing Characters.........
        '''</summary>
        Friend ReadOnly Property ResizingChars() As String
            Get
                Return ResourceManager.GetString("ResizingChars", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
