Namespace My.Resources

	<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
	 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("DMKSoftware.CodeGenerators.Tools.StronglyTypedResourceBuilderEx", "2.7.0.0")>  _
	Friend Class Res

		Private Shared resourceMan As Global.System.Resources.ResourceManager

		Private Shared _InternalSyncObject As Global.System.Object

		Private Shared resourceCulture As Global.System.Globalization.CultureInfo

		<Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
		Friend Sub New()
			MyBase.New
		End Sub

		<Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
		Friend Shared ReadOnly Property InternalSyncObject() As Global.System.Object
			Get
				If Object.ReferenceEquals(_InternalSyncObject, Nothing) Then
					Global.System.Threading.Interlocked.CompareExchange(_InternalSyncObject, New Global.System.Object(), Nothing)
				End If
				Return _InternalSyncObject
			End Get
		End Property

		<Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode"),  _
		 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
		Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
			Get
				If Object.ReferenceEquals(resourceMan, Nothing) Then
					SyncLock InternalSyncObject
						If Object.ReferenceEquals(resourceMan, Nothing) Then
							Global.System.Threading.Interlocked.Exchange(resourceMan, New Global.System.Resources.ResourceManager(StringResolver.ResolveString(-1299188187), GetType(Res).Assembly))
						End If
					End SyncLock
				End If
				Return resourceMan
			End Get
		End Property

		<Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode"),  _
		 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
		Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
			Get
				Return resourceCulture
			End Get
			Set(ByVal value As Global.System.Globalization.CultureInfo)
				resourceCulture = value
			End Set
		End Property

		Friend Shared ReadOnly Property Constant() As String
			Get
				Return ResourceManager.GetString(StringResolver.ResolveString(-1299188202), resourceCulture)
			End Get
		End Property

		Friend Shared ReadOnly Property Constant2() As String
			Get
				Return ResourceManager.GetString(StringResolver.ResolveString(-1299188219), resourceCulture)
			End Get
		End Property

		Friend Shared ReadOnly Property Definition() As String
			Get
				Return ResourceManager.GetString(StringResolver.ResolveString(-1299214048), resourceCulture)
			End Get
		End Property

		Friend Shared ReadOnly Property Obis() As String
			Get
				Return ResourceManager.GetString(StringResolver.ResolveString(-1299188107), resourceCulture)
			End Get
		End Property

		Friend Shared ReadOnly Property ObisTables() As String
			Get
				Return ResourceManager.GetString(StringResolver.ResolveString(-1299188120), resourceCulture)
			End Get
		End Property

		Friend NotInheritable Class ResourceHolder
			Public Sub New()
			End Sub
		End Class

	End Class

End Namespace
