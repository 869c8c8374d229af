''' <summary>
''' Outer class whose only member is the nested Call_Forms structure. Call_Forms is a large set of
''' independent read/write values, grouped in regions by area: project, project items, list helpers,
''' metering equipment, call extension, movement, classes, connection, units, region and project
''' tables. Many groups pair a numeric Id with Sg and Ds strings, and several keep a current and an
''' old (or new) value next to a Boolean Change_ or New_ flag. No member validates, derives or links
''' any value, so keeping ids, old/new pairs and flags consistent falls to the code that fills the
''' structure.
''' </summary>
Public Class Clas_Forms
    ''' <summary>
    ''' Call_Forms is a Structure, so assigning it or passing it ByVal copies every field, and
    ''' changing the copy leaves the original unchanged. The one array field is the exception: both
    ''' copies hold the same array reference, so a change to an element shows in both. Because this
    ''' is a value type, VB will not let you set a property of a Call_Forms reached through another
    ''' property or a function result. Copy it to a local variable, change the local, then assign it
    ''' back.
    ''' </summary>
    Public Structure Call_Forms
#Region "Propriedades"

#Region "Form_Call"

#Region "Li_Form"
        ''' <summary>
        ''' Id and Id_Old are two separate fields. Nothing here copies Id into Id_Old when Id
        ''' changes, so a caller that needs the previous value must set Id_Old itself.
        ''' </summary>
        Private _Id As Double
        Public Property Id As Double
            Get
                Return _Id
            End Get
            Set(ByVal value As Double)
                _Id = value
            End Set
        End Property
        Private _Id_Old As Double
        Public Property Id_Old As Double
            Get
                Return _Id_Old
            End Get
            Set(ByVal value As Double)
                _Id_Old = value
            End Set
        End Property

        ''' <summary>
        ''' String fields in this structure start as Nothing, not as an empty string. VB's =
        ''' operator treats Nothing and "" as equal, but calling a member such as .Length or .Trim
        ''' on an unset field throws NullReferenceException.
        ''' </summary>
        Private _Criterion_Owner As String
        Public Property Criterion_Owner As String
            Get
                Return _Criterion_Owner
            End Get
            Set(ByVal value As String)
                _Criterion_Owner = value
            End Set
        End Property

        ''' <summary>
        ''' Both Method_* values are stored as plain text. The structure never reads, parses or acts
        ''' on them, so their format is set entirely by the code that assigns and reads them.
        ''' </summary>
        Private _Method_Exclude_Form_List As String
        Public Property Method_Exclude_Form_List As String
            Get
                Return _Method_Exclude_Form_List
            End Get
            Set(ByVal value As String)
                _Method_Exclude_Form_List = value
            End Set
        End Property

        Private _Method_Add_Form_List As String
        Public Property Method_Add_Form_List As String
            Get
                Return _Method_Add_Form_List
            End Get
            Set(ByVal value As String)
                _Method_Add_Form_List = value
            End Set
        End Property

#End Region

#Region "Cd_Project"
        Private _Id_Project As Double
        Public Property Id_Project As Double
            Get
                Return _Id_Project
            End Get
            Set(ByVal value As Double)
                _Id_Project = value
            End Set
        End Property

        ''' <summary>
        ''' In the Sg_ and Ds_ properties, Set is declared before Get. Accessor order in VB has no
        ''' effect, so they behave exactly like the Get-first properties.
        ''' </summary>
        Private _Sg_Project As String
        Public Property Sg_Project As String
            Set(ByVal value As String)
                _Sg_Project = value
            End Set
            Get
                Return _Sg_Project
            End Get
        End Property

        Private _Ds_Project As String
        Public Property Ds_Project As String
            Set(ByVal value As String)
                _Ds_Project = value
            End Set
            Get
                Return _Ds_Project
            End Get
        End Property
#End Region

#Region "CdProjetoItem"
        ''' <summary>
        ''' The Tipo_Prj_Movto_Item group is an Id (Double), Sg and Ds triple. The _X group below
        ''' has the same three members with its own storage, so setting one group never changes the
        ''' other.
        ''' </summary>
        Private _Id_Tipo_Prj_Movto_Item As Double
        Public Property Id_Tipo_Prj_Movto_Item As Double
            Get
                Return _Id_Tipo_Prj_Movto_Item
            End Get
            Set(ByVal value As Double)
                _Id_Tipo_Prj_Movto_Item = value
            End Set
        End Property
        Private _Sg_Tipo_Prj_Movto_Item As String
        Public Property Sg_Tipo_Prj_Movto_Item As String
            Set(ByVal value As String)
                _Sg_Tipo_Prj_Movto_Item = value
            End Set
            Get
                Return _Sg_Tipo_Prj_Movto_Item
            End Get
        End Property
        Private _Ds_Tipo_Prj_Movto_Item As String
        Public Property Ds_Tipo_Prj_Movto_Item As String
            Set(ByVal value As String)
                _Ds_Tipo_Prj_Movto_Item = value
            End Set
            Get
                Return _Ds_Tipo_Prj_Movto_Item
            End Get
        End Property
#End Region

#Region "Cd_Projeto_Item_X"
        ''' <summary>
        ''' Independent copy of the triple above. A caller that wants both groups to hold the same
        ''' item must assign both.
        ''' </summary>
        Private _Id_Tipo_Prj_Movto_Item_X As Double
        Public Property Id_Tipo_Prj_Movto_Item_X As Double
            Get
                Return _Id_Tipo_Prj_Movto_Item_X
            End Get
            Set(ByVal value As Double)
                _Id_Tipo_Prj_Movto_Item_X = value
            End Set
        End Property
        Private _Sg_Tipo_Prj_Movto_Item_X As String
        Public Property Sg_Tipo_Prj_Movto_Item_X As String
            Set(ByVal value As String)
                _Sg_Tipo_Prj_Movto_Item_X = value
            End Set
            Get
                Return _Sg_Tipo_Prj_Movto_Item_X
            End Get
        End Property
        Private _Ds_Tipo_Prj_Movto_Item_X As String
        Public Property Ds_Tipo_Prj_Movto_Item_X As String
            Set(ByVal value As String)
                _Ds_Tipo_Prj_Movto_Item_X = value
            End Set
            Get
                Return _Ds_Tipo_Prj_Movto_Item_X
            End Get
        End Property
#End Region

#Region "Espeícificos para listas"
        ''' <summary>
        ''' The list helper values (Id_Ordem, Id_Aux, Id_Pat, Ds_Pat, the Pat dates, Coodernada_xy
        ''' and Value_Aux) carry no rules of their own. Numeric ones start at 0, Ds_Pat at Nothing
        ''' and Value_Aux at False.
        ''' </summary>
        Private _Id_Ordem As Double
        Public Property Id_Ordem As Double
            Get
                Return _Id_Ordem
            End Get
            Set(ByVal value As Double)
                _Id_Ordem = value
            End Set
        End Property

        Private _Id_Aux As Double
        Public Property Id_Aux As Double
            Get
                Return _Id_Aux
            End Get
            Set(ByVal value As Double)
                _Id_Aux = value
            End Set
        End Property

        Private _Id_Pat As Double
        Public Property Id_Pat As Double
            Get
                Return _Id_Pat
            End Get
            Set(ByVal value As Double)
                _Id_Pat = value
            End Set
        End Property

        Private _Ds_Pat As String
        Public Property Ds_Pat As String
            Set(ByVal value As String)
                _Ds_Pat = value
            End Set
            Get
                Return _Ds_Pat
            End Get
        End Property

        ''' <summary>
        ''' An unset Date field holds Date.MinValue (01/01/0001 00:00:00), not Nothing, so "never
        ''' assigned" must be checked against that value. No code checks that Dt_Pat_Start falls on
        ''' or before Dt_Pat_Finish.
        ''' </summary>
        Private _Dt_Pat_Start As Date
        Public Property Dt_Pat_Start As Date
            Get
                Return _Dt_Pat_Start
            End Get
            Set(ByVal value As Date)
                _Dt_Pat_Start = value
            End Set
        End Property

        Private _Dt_Pat_Finish As Date
        Public Property Dt_Pat_Finish As Date
            Get
                Return _Dt_Pat_Finish
            End Get
            Set(ByVal value As Date)
                _Dt_Pat_Finish = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to Nothing, so reading .Length or an element before assigning throws. The
        ''' setter stores the array reference it is given, not a copy, so later changes the caller
        ''' makes to that array show up here. Copies of the structure also share it.
        ''' </summary>
        Private _Coodernada_xy As String()
        Property Coodernada_xy As String()
            Get
                Return _Coodernada_xy
            End Get
            Set(ByVal value As String())
                _Coodernada_xy = value
            End Set
        End Property

        ''' <summary>
        ''' Value_Aux is a general-purpose Boolean, False by default. Its meaning depends entirely
        ''' on the calling code.
        ''' </summary>
        Private _Value_Aux As Boolean
        Property Value_Aux As Boolean
            Get
                Return _Value_Aux
            End Get
            Set(ByVal value As Boolean)
                _Value_Aux = value
            End Set
        End Property

#End Region

#Region "MdEquipahamentoMedidaO"
        ''' <summary>
        ''' The metering and call extension ids are Long, while most other ids are Double. Moving a
        ''' Double into them rounds to the nearest whole number, with halves going to the even
        ''' neighbour (2.5 becomes 2, 3.5 becomes 4). Values beyond the Long range raise
        ''' OverflowException.
        ''' </summary>
        Private _Id_Eq_Meterage_New As Long
        Public Property Id_Eq_Meterage_New As Long
            Get
                Return _Id_Eq_Meterage_New
            End Get
            Set(ByVal value As Long)
                _Id_Eq_Meterage_New = value
            End Set
        End Property

        Private _Sg_Eq_Meterage_New As String
        Public Property Sg_Eq_Meterage_New As String
            Set(ByVal value As String)
                _Sg_Eq_Meterage_New = value
            End Set
            Get
                Return _Sg_Eq_Meterage_New
            End Get

        End Property

        Private _Ds_Eq_Meterage_New As String
        Public Property Ds_Eq_Meterage_New As String
            Set(ByVal value As String)
                _Ds_Eq_Meterage_New = value
            End Set
            Get
                Return _Ds_Eq_Meterage_New
            End Get
        End Property

        ''' <summary>
        ''' Id_Eq_Meterage_Old mirrors Id_Eq_Meterage_New with its own storage. Setting one never
        ''' changes the other.
        ''' </summary>
        Private _Id_Eq_Meterage_Old As Long
        Public Property Id_Eq_Meterage_Old As Long
            Get
                Return _Id_Eq_Meterage_Old
            End Get
            Set(ByVal value As Long)
                _Id_Eq_Meterage_Old = value
            End Set
        End Property

        Private _Sg_Eq_Meterage_Old As String
        Public Property Sg_Eq_Meterage_Old As String
            Set(ByVal value As String)
                _Sg_Eq_Meterage_Old = value
            End Set
            Get
                Return _Sg_Eq_Meterage_Old
            End Get

        End Property

        Private _Ds_Eq_Meterage_Old As String
        Public Property Ds_Eq_Meterage_Old As String
            Set(ByVal value As String)
                _Ds_Eq_Meterage_Old = value
            End Set
            Get
                Return _Ds_Eq_Meterage_Old
            End Get
        End Property

        ''' <summary>
        ''' A stored flag, not computed by comparing the old and new metering ids. Unless the caller
        ''' keeps it in line, it can be True while the ids match, or False while they differ.
        ''' </summary>
        Private _Change_Eq_Meterage As Boolean
        Public Property Change_Eq_Meterage As Boolean
            Get
                Return _Change_Eq_Meterage
            End Get
            Set(ByVal value As Boolean)
                _Change_Eq_Meterage = value
            End Set
        End Property
#End Region

#Region "Chamada Extensão"

        ''' <summary>
        ''' The call extension group repeats the metering pattern: Long Id, Sg and Ds for the old
        ''' value, the same three for the new value, and a separate Change_ flag.
        ''' </summary>
        Private _Id_Call_Extension_Old As Long
        Public Property Id_Call_Extension_Old As Long
            Get
                Return _Id_Call_Extension_Old
            End Get
            Set(ByVal value As Long)
                _Id_Call_Extension_Old = value
            End Set
        End Property

        Private _Sg_Call_Extension_Old As String
        Public Property Sg_Call_Extension_Old As String
            Set(ByVal value As String)
                _Sg_Call_Extension_Old = value
            End Set
            Get
                Return _Sg_Call_Extension_Old
            End Get
        End Property

        Private _Ds_Call_Extension_Old As String
        Public Property Ds_Call_Extension_Old As String
            Set(ByVal value As String)
                _Ds_Call_Extension_Old = value
            End Set
            Get
                Return _Ds_Call_Extension_Old
            End Get
        End Property

        ''' <summary>
        ''' Independent of the _Old members above. Nothing copies the new id into the old one, or
        ''' the reverse.
        ''' </summary>
        Private _Id_Call_Extension_New As Long
        Public Property Id_Call_Extension_New As Long
            Get
                Return _Id_Call_Extension_New
            End Get
            Set(ByVal value As Long)
                _Id_Call_Extension_New = value
            End Set
        End Property

        Private _Sg_Call_Extension_New As String
        Public Property Sg_Call_Extension_New As String
            Set(ByVal value As String)
                _Sg_Call_Extension_New = value
            End Set
            Get
                Return _Sg_Call_Extension_New
            End Get
        End Property

        Private _Ds_Call_Extension_New As String
        Public Property Ds_Call_Extension_New As String
            Set(ByVal value As String)
                _Ds_Call_Extension_New = value
            End Set
            Get
                Return _Ds_Call_Extension_New
            End Get
        End Property

        ''' <summary>
        ''' Like Change_Eq_Meterage, this flag is set by the caller and is never derived from the
        ''' old and new values. It is also separate from New_Call_Extension, declared further down.
        ''' </summary>
        Private _Change_Call_Extension As Boolean
        Public Property Change_Call_Extension As Boolean
            Get
                Return _Change_Call_Extension
            End Get
            Set(ByVal value As Boolean)
                _Change_Call_Extension = value
            End Set
        End Property

#End Region

#Region "Movimento"
        ''' <summary>
        ''' Dt_Movimento defaults to Date.MinValue when unset.
        ''' </summary>
        Private _Dt_Movimento As Date
        Public Property Dt_Movimento As Date
            Get
                Return _Dt_Movimento
            End Get
            Set(ByVal value As Date)
                _Dt_Movimento = value
            End Set
        End Property

        ''' <summary>
        ''' Protocol is a Double and SubProtocol an Integer. Assigning a Double with a fractional
        ''' part to SubProtocol rounds it, with halves going to the even neighbour.
        ''' </summary>
        Private _Protocol As Double
        Public Property Protocol As Double
            Get
                Return _Protocol
            End Get
            Set(ByVal value As Double)
                _Protocol = value
            End Set
        End Property

        Private _SubProtocol As Integer
        Public Property SubProtocol As Integer
            Get
                Return _SubProtocol
            End Get
            Set(ByVal value As Integer)
                _SubProtocol = value
            End Set
        End Property

        ''' <summary>
        ''' Id_Sequencia_Os and Id_Sub_Sequencia_Os are both Double and start at 0. No code ties the
        ''' sub-sequence to the sequence.
        ''' </summary>
        Private _Id_Sequencia_Os As Double
        Public Property Id_Sequencia_Os As Double
            Get
                Return _Id_Sequencia_Os
            End Get
            Set(ByVal value As Double)
                _Id_Sequencia_Os = value
            End Set
        End Property

        Private _Id_Sub_Sequencia_Os As Double
        Public Property Id_Sub_Sequencia_Os As Double
            Get
                Return _Id_Sub_Sequencia_Os
            End Get
            Set(ByVal value As Double)
                _Id_Sub_Sequencia_Os = value
            End Set
        End Property

#End Region

#End Region

#Region "Unidade Class"
        ''' <summary>
        ''' This id is a String, not a number, so comparisons are textual: "01" and "1" are
        ''' different values, and leading zeros are kept.
        ''' </summary>
        Private _Id_Class_Comercial As String
        Public Property Id_Class_Comercial As String
            Get
                Return _Id_Class_Comercial
            End Get
            Set(ByVal value As String)
                _Id_Class_Comercial = value
            End Set
        End Property

        Private _Ds_Class_Comercial As String
        Public Property Ds_Class_Comercial As String
            Set(ByVal value As String)
                _Ds_Class_Comercial = value
            End Set
            Get
                Return _Ds_Class_Comercial
            End Get
        End Property


#End Region

#Region "Class_Comercial Sub"
        ''' <summary>
        ''' Id_Class_Comercial_Sub is also a String. Nothing links it to Id_Class_Comercial, so a
        ''' sub-class id can be stored without any parent class being set.
        ''' </summary>
        Private _Id_Class_Comercial_Sub As String
        Public Property Id_Class_Comercial_Sub As String
            Get
                Return _Id_Class_Comercial_Sub
            End Get
            Set(ByVal value As String)
                _Id_Class_Comercial_Sub = value
            End Set
        End Property

        Private _Ds_Class_Comercial_Sub As String
        Public Property Ds_Class_Comercial_Sub As String
            Set(ByVal value As String)
                _Ds_Class_Comercial_Sub = value
            End Set
            Get
                Return _Ds_Class_Comercial_Sub
            End Get
        End Property


#End Region

#Region "Cd_CP"

        ''' <summary>
        ''' Id_Pat_Det and Id_Pat_Det_Old are kept separately. The old value changes only when a
        ''' caller assigns it.
        ''' </summary>
        Private _Id_Pat_Det As Double
        Public Property Id_Pat_Det As Double
            Get
                Return _Id_Pat_Det
            End Get
            Set(ByVal value As Double)
                _Id_Pat_Det = value
            End Set
        End Property
        Private _Id_Pat_Det_Old As Double
        Public Property Id_Pat_Det_Old As Double
            Get
                Return _Id_Pat_Det_Old
            End Get
            Set(ByVal value As Double)
                _Id_Pat_Det_Old = value
            End Set
        End Property

        ''' <summary>
        ''' Id_Saida_Almox (Double) and Ds_Saida_Almox (String) form a plain id/description pair.
        ''' Nothing checks that they match.
        ''' </summary>
        Private _Id_Saida_Almox As Double
        Public Property Id_Saida_Almox As Double
            Get
                Return _Id_Saida_Almox
            End Get
            Set(ByVal value As Double)
                _Id_Saida_Almox = value
            End Set
        End Property

        Private _Ds_Saida_Almox As String
        Public Property Ds_Saida_Almox As String
            Set(ByVal value As String)
                _Ds_Saida_Almox = value
            End Set
            Get
                Return _Ds_Saida_Almox
            End Get
        End Property

        ''' <summary>
        ''' Rule_Mov, like Rule_Alias below, is free text with no format check. It starts as
        ''' Nothing.
        ''' </summary>
        Private _Rule_Mov As String
        Public Property Rule_Mov As String
            Get
                Return _Rule_Mov
            End Get
            Set(ByVal value As String)
                _Rule_Mov = value
            End Set
        End Property

#End Region

#Region "Form Conection"

        ''' <summary>
        ''' Id_Clients_Pending is a Double defaulting to 0, so "no pending client" and "pending
        ''' client id 0" look the same.
        ''' </summary>
        Private _Id_Clients_Pending As Double
        Public Property Id_Clients_Pending As Double
            Get
                Return _Id_Clients_Pending
            End Get
            Set(ByVal value As Double)
                _Id_Clients_Pending = value
            End Set
        End Property

        ''' <summary>
        ''' Client_New and New_Connection are independent flags, both False by default. Setting one
        ''' does not change the other.
        ''' </summary>
        Private _Client_New As Boolean
        Public Property Client_New As Boolean
            Get
                Return _Client_New
            End Get
            Set(ByVal value As Boolean)
                _Client_New = value
            End Set
        End Property

        Private _New_Connection As Boolean
        Public Property New_Connection As Boolean
            Get
                Return _New_Connection
            End Get
            Set(ByVal value As Boolean)
                _New_Connection = value
            End Set
        End Property

        ''' <summary>
        ''' Id_Ponto_Notavel and Id_Ponto_Notavel_Old are separate fields. A caller tracking a
        ''' change must save the current value into the _Old field before overwriting it.
        ''' </summary>
        Private _Id_Ponto_Notavel As Double
        Public Property Id_Ponto_Notavel As Double
            Get
                Return _Id_Ponto_Notavel
            End Get
            Set(ByVal value As Double)
                _Id_Ponto_Notavel = value
            End Set
        End Property

        Private _Id_Ponto_Notavel_Old As Double
        Public Property Id_Ponto_Notavel_Old As Double
            Get
                Return _Id_Ponto_Notavel_Old
            End Get
            Set(ByVal value As Double)
                _Id_Ponto_Notavel_Old = value
            End Set
        End Property

        ''' <summary>
        ''' Rule_Alias is stored as given, with no trimming or case change, so a comparison against
        ''' it is exact unless the reader normalises it.
        ''' </summary>
        Private _Rule_Alias As String
        Public Property Rule_Alias As String
            Get
                Return _Rule_Alias
            End Get
            Set(ByVal value As String)
                _Rule_Alias = value
            End Set
        End Property
#End Region

#Region "Class"
        ''' <summary>
        ''' Transformer, disconnector, regulator and reactive compensator each get the same triple:
        ''' a Double Id, a String In_ value and a String Ds_ description. The consumer entry further
        ''' down has only Id and Ds. Each member has its own field, so no value is shared between
        ''' units.
        ''' </summary>
        Private _Id_Un_Transformador As Double
        Public Property Id_Un_Transformador As Double
            Get
                Return _Id_Un_Transformador
            End Get
            Set(ByVal value As Double)
                _Id_Un_Transformador = value
            End Set
        End Property

        Private _In_Un_Transformador As String
        Public Property In_Un_Transformador As String
            Get
                Return _In_Un_Transformador
            End Get
            Set(ByVal value As String)
                _In_Un_Transformador = value
            End Set
        End Property

        Private _Ds_Un_Transformador As String
        Public Property Ds_Un_Transformador As String
            Set(ByVal value As String)
                _Ds_Un_Transformador = value
            End Set
            Get
                Return _Ds_Un_Transformador
            End Get
        End Property

        ''' <summary>
        ''' The disconnector triple has the same shape as the transformer one, with independent
        ''' storage.
        ''' </summary>
        Private _Id_Un_Disconnector As Double
        Public Property Id_Un_Disconnector As Double
            Get
                Return _Id_Un_Disconnector
            End Get
            Set(ByVal value As Double)
                _Id_Un_Disconnector = value
            End Set
        End Property

        Private _In_Un_Disconnector As String
        Public Property In_Un_Disconnector As String
            Get
                Return _In_Un_Disconnector
            End Get
            Set(ByVal value As String)
                _In_Un_Disconnector = value
            End Set
        End Property

        Private _Ds_Un_Disconnector As String
        Public Property Ds_Un_Disconnector As String
            Set(ByVal value As String)
                _Ds_Un_Disconnector = value
            End Set
            Get
                Return _Ds_Un_Disconnector
            End Get
        End Property

        ''' <summary>
        ''' The regulator triple follows the same pattern.
        ''' </summary>
        Private _Id_Un_Regulator As Double
        Public Property Id_Un_Regulator As Double
            Get
                Return _Id_Un_Regulator
            End Get
            Set(ByVal value As Double)
                _Id_Un_Regulator = value
            End Set
        End Property

        Private _In_Un_Regulator As String
        Public Property In_Un_Regulator As String
            Get
                Return _In_Un_Regulator
            End Get
            Set(ByVal value As String)
                _In_Un_Regulator = value
            End Set
        End Property

        Private _Ds_Un_Regulator As String
        Public Property Ds_Un_Regulator As String
            Set(ByVal value As String)
                _Ds_Un_Regulator = value
            End Set
            Get
                Return _Ds_Un_Regulator
            End Get
        End Property

        ''' <summary>
        ''' The reactive compensator triple follows the same pattern. The spelling Compesator is
        ''' part of the member names, so callers must use it exactly.
        ''' </summary>
        Private _Id_Un_Compesator_Reactive As Double
        Public Property Id_Un_Compesator_Reactive As Double
            Get
                Return _Id_Un_Compesator_Reactive
            End Get
            Set(ByVal value As Double)
                _Id_Un_Compesator_Reactive = value
            End Set
        End Property

        Private _In_Un_Compesator_Reactive As String
        Public Property In_Un_Compesator_Reactive As String
            Get
                Return _In_Un_Compesator_Reactive
            End Get
            Set(ByVal value As String)
                _In_Un_Compesator_Reactive = value
            End Set
        End Property

        Private _Ds_Un_Compesator_Reactive As String
        Public Property Ds_Un_Compesator_Reactive As String
            Set(ByVal value As String)
                _Ds_Un_Compesator_Reactive = value
            End Set
            Get
                Return _Ds_Un_Compesator_Reactive
            End Get
        End Property

        ''' <summary>
        ''' The consumer entry has no In_ member, unlike the four unit triples above.
        ''' </summary>
        Private _Id_Un_Consumer As Double
        Public Property Id_Un_Consumer As Double
            Get
                Return _Id_Un_Consumer
            End Get
            Set(ByVal value As Double)
                _Id_Un_Consumer = value
            End Set
        End Property

        Private _Ds_Un_Consumer As String
        Public Property Ds_Un_Consumer As String
            Set(ByVal value As String)
                _Ds_Un_Consumer = value
            End Set
            Get
                Return _Ds_Un_Consumer
            End Get
        End Property
#End Region

#Region "Unidade class 2"
        ''' <summary>
        ''' The zone, book and account identifiers are Strings, so leading zeros and non-digit
        ''' characters are kept exactly as assigned.
        ''' </summary>
        Private _Identifier_Zone As String
        Public Property Identifier_Zone As String
            Get
                Return _Identifier_Zone
            End Get
            Set(ByVal value As String)
                _Identifier_Zone = value
            End Set
        End Property

        Private _Identifier_Book As String
        Public Property Identifier_Book As String
            Get
                Return _Identifier_Book
            End Get
            Set(ByVal value As String)
                _Identifier_Book = value
            End Set
        End Property

        Private _Identifier_Account As String
        Public Property Identifier_Account As String
            Get
                Return _Identifier_Account
            End Get
            Set(ByVal value As String)
                _Identifier_Account = value
            End Set
        End Property

        ''' <summary>
        ''' Dt_Conection and Dt_New_Conection both default to Date.MinValue. No code checks that the
        ''' new date falls after the original one.
        ''' </summary>
        Private _Dt_Conection As Date
        Public Property Dt_Conection As Date
            Get
                Return _Dt_Conection
            End Get
            Set(ByVal value As Date)
                _Dt_Conection = value
            End Set
        End Property

        Private _Dt_New_Conection As Date
        Public Property Dt_New_Conection As Date
            Get
                Return _Dt_New_Conection
            End Get
            Set(ByVal value As Date)
                _Dt_New_Conection = value
            End Set
        End Property


#End Region

#Region "cd_Tipo_Medidor"
        ''' <summary>
        ''' Id_Type_Default_Meterage is a Double, unlike the Long metering ids above, so moving a
        ''' value between them involves a conversion.
        ''' </summary>
        Private _Id_Type_Default_Meterage As Double
        Public Property Id_Type_Default_Meterage As Double
            Get
                Return _Id_Type_Default_Meterage
            End Get
            Set(ByVal value As Double)
                _Id_Type_Default_Meterage = value
            End Set
        End Property

        Private _Sg_Type_Default_Meterage As String
        Public Property Sg_Type_Default_Meterage As String
            Set(ByVal value As String)
                _Sg_Type_Default_Meterage = value
            End Set
            Get
                Return _Sg_Type_Default_Meterage
            End Get
        End Property

        Private _Ds_Type_Default_Meterage As String
        Public Property Ds_Type_Default_Meterage As String
            Set(ByVal value As String)
                _Ds_Type_Default_Meterage = value
            End Set
            Get
                Return _Ds_Type_Default_Meterage
            End Get
        End Property
#End Region

#Region "class administrador"
        ''' <summary>
        ''' Id_Region is an Integer, so assigning a Double id from elsewhere in this structure
        ''' rounds it and can overflow above 2,147,483,647.
        ''' </summary>
        Private _Id_Region As Integer
        Public Property Id_Region As Integer
            Get
                Return _Id_Region
            End Get
            Set(ByVal value As Integer)
                _Id_Region = value
            End Set
        End Property

        Private _Sg_Region As String
        Public Property Sg_Region As String
            Set(ByVal value As String)
                _Sg_Region = value
            End Set
            Get
                Return _Sg_Region
            End Get
        End Property

        Private _Ds_Region As String
        Public Property Ds_Region As String
            Set(ByVal value As String)
                _Ds_Region = value
            End Set
            Get
                Return _Ds_Region
            End Get
        End Property
#End Region

#Region "Tabelas de Projeto"

        ''' <summary>
        ''' Table_Name is plain text. Nothing here checks it against any list of tables.
        ''' </summary>
        Private _Table_Name As String
        Public Property Table_Name As String
            Set(ByVal value As String)
                _Table_Name = value
            End Set
            Get
                Return _Table_Name
            End Get
        End Property

        ''' <summary>
        ''' Id_Situation_Table and Id_Position_Table are Doubles that start at 0. They are not
        ''' derived from Table_Name.
        ''' </summary>
        Private _Id_Situation_Table As Double
        Public Property Id_Situation_Table As Double
            Get
                Return _Id_Situation_Table
            End Get
            Set(ByVal value As Double)
                _Id_Situation_Table = value
            End Set
        End Property

        Private _Id_Position_Table As Double
        Public Property Id_Position_Table As Double
            Get
                Return _Id_Position_Table
            End Get
            Set(ByVal value As Double)
                _Id_Position_Table = value
            End Set
        End Property


#End Region

#Region "Chamada Extensão"
        ''' <summary>
        ''' This region shares its name with the earlier call extension region. Region names only
        ''' affect editor folding, so the duplicate has no effect on the code. New_Call_Extension is
        ''' its own flag, separate from Change_Call_Extension, and both default to False.
        ''' </summary>
        Private _New_Call_Extension As Boolean
        Public Property New_Call_Extension As Boolean
            Get
                Return _New_Call_Extension
            End Get
            Set(ByVal value As Boolean)
                _New_Call_Extension = value
            End Set
        End Property
#End Region

#End Region


    End Structure


End Class
