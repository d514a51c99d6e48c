' Registers a gauge gadget with the dashboard layout and exposes its settings in a property grid.
' GaugeGadgetLayoutItem supplies the gadget's icon and caption and returns its hosted control as a
' GaugeGadget. GaugeGadgetLayoutItemProperties wraps one such layout item. It routes template,
' display range and border to the layout item, and routes code, title, gauge type, value limits
' and range bounds to fields on the gadget itself. Each gadget-backed accessor looks up the gadget
' again through GetGadget on every call, so nothing is cached in the wrapper.
Imports System.ComponentModel
Imports velvatix.Helper
Imports DevExpress.XtraGauges.Core.Model
Imports DevExpress.XtraGauges.Win
Imports DevExpress.XtraGauges.Win.Gauges.Digital
Imports DevExpress.XtraGauges.Core.Base
Imports DevExpress.XtraGauges.Core.Drawing
Imports DevExpress.XtraGauges.Base
Imports DevExpress.XtraGauges.Core.Customization
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository


Namespace Dashboard

#Region "GaugeGadgetLayoutItem"
	''' <summary>
	''' Layout item that hosts a gauge gadget; the two overrides provide the icon and localized
	''' caption that the layout shows for this gadget kind.
	''' </summary>
	Public Class GaugeGadgetLayoutItem
		Inherits GadgetLayoutItem
		Protected Overrides Function GetGadgetIcon() As System.Drawing.Image
			Return velvatix.BO.ResourceProxy.GetImg("Meter", Nothing)
		End Function
		Protected Overrides Function GetGadgetName() As String
			Return SatResourceProxy.ResStr("Gauge Gadget")
		End Function

		Public Function GetGadget() As GaugeGadget
			' TryCast gives Nothing instead of throwing when the hosted control is missing or is
			' not a GaugeGadget.
			Return TryCast(Me.controlCore, GaugeGadget)
		End Function
	End Class

	''' <summary>
	''' Property-grid wrapper whose grid categories are ordered by their numeric prefixes; it holds
	''' no values of its own and reads and writes through the wrapped layout item on each access.
	''' </summary>
	Public Class GaugeGadgetLayoutItemProperties
		Inherits DevExpress.XtraLayout.BasePropertyGridObjectWrapper
		<System.ComponentModel.Browsable(False)> _
		Public ReadOnly Property GadgetLayoutItem() As GaugeGadgetLayoutItem
			Get
				' TryCast yields Nothing for any other wrapped type, and the properties below
				' dereference the result directly, so they need the wrapper bound to a
				' GaugeGadgetLayoutItem whose control is a GaugeGadget.
				Return TryCast(Me.WrappedObject, GaugeGadgetLayoutItem)
			End Get
		End Property
		<Category("9.Chart settings(for Advance users)")> _
	Public ReadOnly Property Gauge() As GaugeControl
			Get
				' Hands out the gadget's own GaugeControl, so edits made in the grid change the
				' live control; read-only only stops the reference itself from being replaced.
				Return Me.GadgetLayoutItem.GetGadget().GaugeControl1
			End Get
		End Property

		' Gadget code
		<Description("Gadget code is used to identify datasource. So another button gadget can explicitly point out which data is going to be processed. Ex. lanletec://Form?id=ABC&gadget=Grid1 -> send all data of gadget Grid1 to a new form ABC.")> _
		 <Category(".GadgetCode")> _
		Public Property GadgetCode() As String
			Get
				Return Me.GadgetLayoutItem.GetGadget()._gadgetCode
			End Get

			Set(ByVal value As String)
				' The value is stored on the gadget field after passing through StrUtilities.Nz
				' with String.Empty as the fallback argument; the layout item is not touched.
				Me.GadgetLayoutItem.GetGadget()._gadgetCode = StrUtilities.Nz(value, String.Empty)
			End Set
		End Property


		' Gadget title
		<Category(".Title")> _
		  <Description("The Gadget title")> _
		 Public Property Title() As String
			Get
				Return Me.GadgetLayoutItem.GetGadget()._title
			End Get

			Set(ByVal value As String)
				Me.GadgetLayoutItem.GetGadget()._title = StrUtilities.Nz(value, String.Empty)
			End Set
		End Property
		' Gadget Template

		<[TypeConverter](GetType(TemplateNameConverter))> _
		  <Description("The Gadget Template")> _
		  <Category("1.DataSource")> _
		Public Property Template() As String
			Get
				' Template and DisplayRange are kept on the layout item rather than the gadget,
				' and they are passed through unchanged without the Nz step the gadget-backed
				' strings use.
				Return Me.GadgetLayoutItem.Template
			End Get

			Set(ByVal value As String)
				Me.GadgetLayoutItem.Template = value
			End Set
		End Property
		' Gadget Display Range
		<Description("The Gadget Display range")> _
		 <Category("1.DataSource")> _
		 <[TypeConverter](GetType(TemplateNameRangeConverter))> _
		Public Property DisplayRange() As String
			Get
				Return Me.GadgetLayoutItem.DisplayRange
			End Get

			Set(ByVal value As String)
				Me.GadgetLayoutItem.DisplayRange = value
			End Set
		End Property

		' Gadget border
		<Description("The Gadget border")> _
		 <Category("3.Appearance")> _
		<DefaultValue(0)> _
		Public Property BorderStyle() As BorderStyles
			Get
				' Border style also belongs to the layout item, so it applies to the item frame
				' rather than to the gauge control.
				Return Me.GadgetLayoutItem.BorderStyle
			End Get

			Set(ByVal value As BorderStyles)
				Me.GadgetLayoutItem.BorderStyle = value
			End Set
		End Property

		'Gauge type
		<[TypeConverter](GetType(GaugeTypeConverter))> _
		 <Description("The Gadget Display range")> _
		 <Category("3.Appearance")> _
		Public Property GaugeType() As String
			Get
				Return Me.GadgetLayoutItem.GetGadget()._gaugeType
			End Get

			Set(ByVal value As String)
				' The grid offers choices through GaugeTypeConverter, but the setter stores
				' whatever string arrives.
				Me.GadgetLayoutItem.GetGadget()._gaugeType = StrUtilities.Nz(value, String.Empty)
			End Set
		End Property

		' Min value
		<Category("4.Values")> _
		  <Description("The Gadget Display range")> _
		 Public Property MinValue() As Decimal
			Get
				Return Me.GadgetLayoutItem.GetGadget()._minValue
			End Get

			Set(ByVal value As Decimal)
				' The write happens only when the value differs. Nothing relates minimum to
				' maximum, so MinValue 100 with MaxValue 50 is stored as given.
				If value <> Me.GadgetLayoutItem.GetGadget()._minValue Then
					Me.GadgetLayoutItem.GetGadget()._minValue = value
				End If
			End Set
		End Property
		' maxvalue
		<Description("The Gadget Display range")> _
		<Category("4.Values")> _
		Public Property MaxValue() As Decimal
			Get
				Return Me.GadgetLayoutItem.GetGadget()._maxValue
			End Get

			Set(ByVal value As Decimal)
				If value <> Me.GadgetLayoutItem.GetGadget()._maxValue Then
					Me.GadgetLayoutItem.GetGadget()._maxValue = value
				End If
			End Set
		End Property

		' lowendvalue
		<Description("The Gadget low range")> _
		  <Category("5.Gauge Ranges")> _
		Public Property LowEndValue() As Decimal
			Get
				Return Me.GadgetLayoutItem.GetGadget()._lowEndValue
			End Get

			Set(ByVal value As Decimal)
				' Range bounds are stored independently. Start is not checked against end, and
				' neither is checked against MinValue or MaxValue, so LowStartValue 40 with
				' LowEndValue 10 is accepted.
				If value <> Me.GadgetLayoutItem.GetGadget()._lowEndValue Then
					Me.GadgetLayoutItem.GetGadget()._lowEndValue = value
				End If
			End Set
		End Property
		' LowStartValue
		<Description("The Gadget low range")> _
		  <Category("5.Gauge Ranges")> _
		Public Property LowStartValue() As Decimal
			Get
				Return Me.GadgetLayoutItem.GetGadget()._lowStartValue
			End Get

			Set(ByVal value As Decimal)
				If value <> Me.GadgetLayoutItem.GetGadget()._lowStartValue Then
					Me.GadgetLayoutItem.GetGadget()._lowStartValue = value
				End If
			End Set
		End Property
		' HighEndValue
		<Description("The Gadget high range")> _
		 <Category("5.Gauge Ranges")> _
		Public Property HighEndValue() As Decimal
			Get
				Return Me.GadgetLayoutItem.GetGadget()._highEndValue
			End Get

			Set(ByVal value As Decimal)
				If value <> Me.GadgetLayoutItem.GetGadget()._highEndValue Then
					Me.GadgetLayoutItem.GetGadget()._highEndValue = value
				End If
			End Set
		End Property
		' hightstartvalue
		<Category("5.Gauge Ranges")> _
		  <Description("The Gadget high range")> _
		Public Property HightStartValue() As Decimal
			Get
				' Despite the property name spelling, this property reads and writes the gadget's
				' _highStartValue field.
				Return Me.GadgetLayoutItem.GetGadget()._highStartValue
			End Get

			Set(ByVal value As Decimal)
				If value <> Me.GadgetLayoutItem.GetGadget()._highStartValue Then
					Me.GadgetLayoutItem.GetGadget()._highStartValue = value
				End If
			End Set
		End Property
		' midendvalue
		<Category("5.Gauge Ranges")> _
		  <Description("The Gadget mid range")> _
		Public Property MidEndValue() As Decimal
			Get
				Return Me.GadgetLayoutItem.GetGadget()._midEndValue
			End Get

			Set(ByVal value As Decimal)
				If value <> Me.GadgetLayoutItem.GetGadget()._midEndValue Then
					Me.GadgetLayoutItem.GetGadget()._midEndValue = value
				End If
			End Set
		End Property
		' midstartvalue
		<Category("5.Gauge Ranges")> _
		<Description("The Gadget mid range")> _
		Public Property MidStartValue() As Decimal
			Get
				Return Me.GadgetLayoutItem.GetGadget()._midStartValue
			End Get

			Set(ByVal value As Decimal)
				If value <> Me.GadgetLayoutItem.GetGadget()._midStartValue Then
					' Like the other range setters, this one only copies the value into the gadget
					' field.
					Me.GadgetLayoutItem.GetGadget()._midStartValue = value
				End If
			End Set
		End Property


		Public Overrides Function Clone() As DevExpress.XtraLayout.BasePropertyGridObjectWrapper
			' Returns a new wrapper with no wrapped object assigned here, so its properties only
			' work after a GaugeGadgetLayoutItem has been attached.
			Return New GaugeGadgetLayoutItemProperties
		End Function

	End Class
#End Region

End Namespace
