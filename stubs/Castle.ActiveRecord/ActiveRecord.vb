' Stand-in for Castle ActiveRecord, which NuGet does not serve here. It holds only the members that
' BackupStudioPCL, its tests and its example call, and hands the work to NHibernate: the mapping of
' each record type is built from its attributes.
Imports System.Reflection
Imports NHibernate
Imports NHibernate.Cfg
Imports NHibernate.Linq
Imports <xmlns="urn:nhibernate-mapping-2.2">

Namespace Castle.ActiveRecord

    <AttributeUsage(AttributeTargets.Class)>
    Public Class ActiveRecordAttribute
        Inherits Attribute

        Public Sub New()
        End Sub

        Public Sub New(table As String)
            Me.Table = table
        End Sub

        Public Property Table As String
        Public Property Where As String
    End Class

    <AttributeUsage(AttributeTargets.Property)>
    Public Class PropertyAttribute
        Inherits Attribute

        Public Property Column As String
        Public Property Insert As Boolean = True
        Public Property Update As Boolean = True
    End Class

    ''' <summary>
    ''' A many-to-one link to the record of the property's type, over the column given.
    ''' </summary>
    Public Class BelongsToAttribute
        Inherits PropertyAttribute
    End Class

    Public Enum PrimaryKeyType
        Identity
    End Enum

    <AttributeUsage(AttributeTargets.Property)>
    Public Class PrimaryKeyAttribute
        Inherits Attribute

        Public Sub New(tipo As PrimaryKeyType)
            Me.Tipo = tipo
        End Sub

        Public ReadOnly Property Tipo As PrimaryKeyType
    End Class

    <Serializable>
    Public MustInherit Class ActiveRecordBase

        ''' <summary>
        ''' Inserts the record or updates its row, in a session of its own, and flushes at once.
        ''' </summary>
        Public Overridable Sub SaveAndFlush()
            Using sesion As ISession = ActiveRecordStarter.Fabrica.OpenSession()
                sesion.SaveOrUpdate(Me)
                sesion.Flush()
            End Using
        End Sub

    End Class

    Public NotInheritable Class ActiveRecordStarter

        Friend Shared Fabrica As ISessionFactory

        ''' <summary>
        ''' Connects with the NHibernate settings given (connection.connection_string, dialect,
        ''' connection.driver_class) and maps each record type from its attributes.
        ''' </summary>
        Public Shared Sub Initialize(configuracion As IDictionary(Of String, String), ParamArray tipos As System.Type())
            Dim cfg As New Configuration()
            cfg.AddProperties(configuracion)
            For Each tipo In tipos
                cfg.AddXmlString(Mapeo(tipo).ToString())
            Next
            Fabrica = cfg.BuildSessionFactory()
        End Sub

        Private Shared Function Mapeo(tipo As System.Type) As XDocument
            Dim ar = tipo.GetCustomAttribute(Of ActiveRecordAttribute)()
            Dim clave = tipo.GetProperties().First(Function(p) p.IsDefined(GetType(PrimaryKeyAttribute)))
            Dim columnas = From p In tipo.GetProperties()
                           Let a = p.GetCustomAttribute(Of PropertyAttribute)()
                           Where a IsNot Nothing AndAlso p IsNot clave
                           Select New XElement(GetXmlNamespace() + If(TypeOf a Is BelongsToAttribute, "many-to-one", "property"),
                                               New XAttribute("name", p.Name), New XAttribute("column", If(a.Column, p.Name)),
                                               New XAttribute("insert", a.Insert.ToString().ToLower()), New XAttribute("update", a.Update.ToString().ToLower()))
            Return <?xml version="1.0"?>
                   <hibernate-mapping>
                       <class name=<%= tipo.FullName & ", " & tipo.Assembly.GetName().Name %> table=<%= If(ar.Table, tipo.Name) %> where=<%= ar.Where %> lazy="false">
                           <id name=<%= clave.Name %> column=<%= If(clave.GetCustomAttribute(Of PropertyAttribute)()?.Column, clave.Name) %>>
                               <generator class=<%= clave.GetCustomAttribute(Of PrimaryKeyAttribute)().Tipo.ToString().ToLower() %>/>
                           </id>
                           <%= columnas %>
                       </class>
                   </hibernate-mapping>
        End Function

    End Class

End Namespace

Namespace Castle.ActiveRecord.Framework

    Public NotInheritable Class ActiveRecordLinq

        ''' <summary>
        ''' Holds each query's session for as long as the query lives, since NHibernate's query
        ''' provider refers to its session only weakly.
        ''' </summary>
        Private Shared ReadOnly Sesiones As New Runtime.CompilerServices.ConditionalWeakTable(Of IQueryProvider, ISession)

        ''' <summary>
        ''' A query of T whose LINQ NHibernate runs as SQL, in a session of its own, so that each
        ''' query loads its records anew.
        ''' </summary>
        Public Shared Function AsQueryable(Of T)() As NhQueryable(Of T)
            Dim sesion As ISession = ActiveRecordStarter.Fabrica.OpenSession()
            Dim consulta As NhQueryable(Of T) = sesion.Query(Of T)()
            Sesiones.Add(consulta.Provider, sesion)
            Return consulta
        End Function

    End Class

End Namespace
