' Gives localized measurement texts as typed shared properties, all read from one resource table.
' ResourceManager builds its manager the first time it is used and keeps it in a shared field.
' Every text property passes its own key and the Culture override to GetString. While Culture is
' unset, lookups follow the current thread's UI culture. Setting it changes the language of every
' later lookup, for all callers at once.
Namespace Driver
	
	'''<summary>
	'''  A strongly-typed resource class, for looking up localized strings, etc.
	'''</summary>
	<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
	 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
	Friend Class TestiMisure
		
		''' <summary>
		''' Cached manager. It is created on the first ResourceManager access and reused after that.
		''' </summary>
		Private Shared resourceMan As Global.System.Resources.ResourceManager
		
		''' <summary>
		''' Culture override shared by all lookups. Nothing lets the manager use the current UI
		''' culture.
		''' </summary>
		Private Shared resourceCulture As Global.System.Globalization.CultureInfo
		
		Friend Sub New()
			MyBase.New
		End Sub
		
		'''<summary>
		'''  Returns the cached ResourceManager instance used by this class.
		'''</summary>
		<Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
		Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
			Get
				' A manager is created only when none is cached yet. The base name must match the
				' embedded resource in this assembly, or GetString throws
				' MissingManifestResourceException.
				If Object.ReferenceEquals(resourceMan, Nothing) Then
					Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Landador.TestiMisure", GetType(TestiMisure).Assembly)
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
		Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
			Get
				Return resourceCulture
			End Get
			Set
				' Takes effect on the next lookup. Strings already read keep the language they
				' were read in.
				resourceCulture = value
			End Set
		End Property
		
		''' <summary>
		''' Each key string must equal its resource entry name exactly. A key with no entry makes
		''' GetString return Nothing instead of throwing.
		''' </summary>
		Friend Shared ReadOnly Property Misure_ActiveEnergyExp() As String
			Get
				Return ResourceManager.GetString("Misure_ActiveEnergyExp", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_ActiveEnergyImp() As String
			Get
				Return ResourceManager.GetString("Misure_ActiveEnergyImp", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_ActiveEnergyImpT1() As String
			Get
				Return ResourceManager.GetString("Misure_ActiveEnergyImpT1", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_ActiveEnergyImpT2() As String
			Get
				Return ResourceManager.GetString("Misure_ActiveEnergyImpT2", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_ActivePower() As String
			Get
				Return ResourceManager.GetString("Misure_ActivePower", resourceCulture)
			End Get
		End Property
		
		''' <summary>
		''' Texts are read again on every access. A caller that stores the result will not see a
		''' later Culture change.
		''' </summary>
		Friend Shared ReadOnly Property Misure_ApparentEnergyExp() As String
			Get
				Return ResourceManager.GetString("Misure_ApparentEnergyExp", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_ApparentEnergyImp() As String
			Get
				Return ResourceManager.GetString("Misure_ApparentEnergyImp", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_ApparentPower() As String
			Get
				Return ResourceManager.GetString("Misure_ApparentPower", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_Current() As String
			Get
				Return ResourceManager.GetString("Misure_Current", resourceCulture)
			End Get
		End Property
		
		''' <summary>
		''' External register texts one to eight are separate entries. A ninth would need both a new
		''' resource entry and a matching property here.
		''' </summary>
		Friend Shared ReadOnly Property Misure_ExternalRegister1() As String
			Get
				Return ResourceManager.GetString("Misure_ExternalRegister1", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_ExternalRegister2() As String
			Get
				Return ResourceManager.GetString("Misure_ExternalRegister2", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_ExternalRegister3() As String
			Get
				Return ResourceManager.GetString("Misure_ExternalRegister3", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_ExternalRegister4() As String
			Get
				Return ResourceManager.GetString("Misure_ExternalRegister4", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_ExternalRegister5() As String
			Get
				Return ResourceManager.GetString("Misure_ExternalRegister5", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_ExternalRegister6() As String
			Get
				Return ResourceManager.GetString("Misure_ExternalRegister6", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_ExternalRegister7() As String
			Get
				Return ResourceManager.GetString("Misure_ExternalRegister7", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_ExternalRegister8() As String
			Get
				Return ResourceManager.GetString("Misure_ExternalRegister8", resourceCulture)
			End Get
		End Property
		
		''' <summary>
		''' If an entry is missing in the chosen culture, the lookup falls back through parent
		''' cultures to the neutral resources before it returns Nothing.
		''' </summary>
		Friend Shared ReadOnly Property Misure_Frequency() As String
			Get
				Return ResourceManager.GetString("Misure_Frequency", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_FundamentalActiveEnergyExp() As String
			Get
				Return ResourceManager.GetString("Misure_FundamentalActiveEnergyExp", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_FundamentalActiveEnergyImp() As String
			Get
				Return ResourceManager.GetString("Misure_FundamentalActiveEnergyImp", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_LineToLineVoltage() As String
			Get
				Return ResourceManager.GetString("Misure_LineToLineVoltage", resourceCulture)
			End Get
		End Property
		
		''' <summary>
		''' Keyed separately for T1 and T2, matching the pairs used by the import active energy
		''' texts.
		''' </summary>
		Friend Shared ReadOnly Property Misure_MaxActivePowerImpT1() As String
			Get
				Return ResourceManager.GetString("Misure_MaxActivePowerImpT1", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_MaxActivePowerImpT2() As String
			Get
				Return ResourceManager.GetString("Misure_MaxActivePowerImpT2", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_PhaseAngle() As String
			Get
				Return ResourceManager.GetString("Misure_PhaseAngle", resourceCulture)
			End Get
		End Property
		
		''' <summary>
		''' Phase voltage and line-to-line voltage have their own entries. Neither text is built
		''' from the other.
		''' </summary>
		Friend Shared ReadOnly Property Misure_PhaseVoltage() As String
			Get
				Return ResourceManager.GetString("Misure_PhaseVoltage", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_PowerFactor() As String
			Get
				Return ResourceManager.GetString("Misure_PowerFactor", resourceCulture)
			End Get
		End Property
		
		''' <summary>
		''' Each reactive energy text, from capacitive to the quadrant ones, is its own key. A
		''' translation missing for one does not affect the others.
		''' </summary>
		Friend Shared ReadOnly Property Misure_ReactiveEnergyCap() As String
			Get
				Return ResourceManager.GetString("Misure_ReactiveEnergyCap", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_ReactiveEnergyExp() As String
			Get
				Return ResourceManager.GetString("Misure_ReactiveEnergyExp", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_ReactiveEnergyImp() As String
			Get
				Return ResourceManager.GetString("Misure_ReactiveEnergyImp", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_ReactiveEnergyInd() As String
			Get
				Return ResourceManager.GetString("Misure_ReactiveEnergyInd", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_ReactiveEnergyQI() As String
			Get
				Return ResourceManager.GetString("Misure_ReactiveEnergyQI", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_ReactiveEnergyQII() As String
			Get
				Return ResourceManager.GetString("Misure_ReactiveEnergyQII", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_ReactiveEnergyQIII() As String
			Get
				Return ResourceManager.GetString("Misure_ReactiveEnergyQIII", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_ReactiveEnergyQIIIQIV() As String
			Get
				Return ResourceManager.GetString("Misure_ReactiveEnergyQIIIQIV", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_ReactiveEnergyQIQII() As String
			Get
				Return ResourceManager.GetString("Misure_ReactiveEnergyQIQII", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_ReactiveEnergyQIV() As String
			Get
				Return ResourceManager.GetString("Misure_ReactiveEnergyQIV", resourceCulture)
			End Get
		End Property
		
		''' <summary>
		''' Callers use the property names. Renaming a property means updating every caller and
		''' keeping its key string in step.
		''' </summary>
		Friend Shared ReadOnly Property Misure_ReactivePower() As String
			Get
				Return ResourceManager.GetString("Misure_ReactivePower", resourceCulture)
			End Get
		End Property
		
		''' <summary>
		''' Misure_Status and Misure_StatusDesc are separate entries, even though one name begins
		''' with the other. Lookups compare the whole key.
		''' </summary>
		Friend Shared ReadOnly Property Misure_Status() As String
			Get
				Return ResourceManager.GetString("Misure_Status", resourceCulture)
			End Get
		End Property
		
		Friend Shared ReadOnly Property Misure_StatusDesc() As String
			Get
				Return ResourceManager.GetString("Misure_StatusDesc", resourceCulture)
			End Get
		End Property
		
		''' <summary>
		''' An entry whose value is empty comes back as an empty string, not as Nothing.
		''' </summary>
		Friend Shared ReadOnly Property Misure_THDCurrent() As String
			Get
				Return ResourceManager.GetString("Misure_THDCurrent", resourceCulture)
			End Get
		End Property
		
		''' <summary>
		''' Like every other text, this one goes through the cached manager, so whichever property
		''' is read first pays the one-time cost of building it.
		''' </summary>
		Friend Shared ReadOnly Property Misure_THDVoltage() As String
			Get
				Return ResourceManager.GetString("Misure_THDVoltage", resourceCulture)
			End Get
		End Property
	End Class
End Namespace
