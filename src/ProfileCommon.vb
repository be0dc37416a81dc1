Imports System.Configuration
Imports System.Data
Imports System.Web.Profile

Namespace MinoLix.Web

    ''' <summary>
    ''' The user's profile; web.config names it in &lt;profile inherits&gt;, so these properties are
    ''' the profile's properties, kept by DatabaseProfileProvider.
    ''' </summary>
    Public Class ProfileCommon
        Inherits ProfileBase

        ''' <summary>
        ''' ProfileBase reads and writes it, filling values from
        ''' DatabaseProfileProvider.GetPropertyValues, so an unstored CartID comes back as 0.
        ''' </summary>
        Public Overridable Property CartID As Integer
            Get
                ' The string must equal the property's name, since the provider stores and finds
                ' values by it.
                Return CInt(GetPropertyValue("CartID"))
            End Get
            Set(value As Integer)
                SetPropertyValue("CartID", value)
            End Set
        End Property

        ''' <summary>
        ''' It is stored as text under "PromotionID" and converted back to Integer on load.
        ''' </summary>
        Public Overridable Property PromotionID As Integer
            Get
                Return CInt(GetPropertyValue("PromotionID"))
            End Get
            Set(value As Integer)
                SetPropertyValue("PromotionID", value)
            End Set
        End Property

        ''' <summary>
        ''' Like CartID, it is 0 when the user has no stored value.
        ''' </summary>
        Public Overridable Property SubmissionID As Integer
            Get
                Return CInt(GetPropertyValue("SubmissionID"))
            End Get
            Set(value As Integer)
                SetPropertyValue("SubmissionID", value)
            End Set
        End Property

    End Class

    ''' <summary>Keeps each signed-in user's profile values in the profile_values table.</summary>
    Public Class DatabaseProfileProvider
        Inherits System.Web.Profile.ProfileProvider

        ''' <summary>
        ''' It is not used in the queries, because stored values are keyed by user name alone.
        ''' </summary>
        Public Overrides Property ApplicationName As String = "/"

        ''' <summary>
        ''' All of the user's stored rows are loaded in one query, then each requested property gets
        ''' its stored value or its type's default.
        ''' </summary>
        Public Overrides Function GetPropertyValues(context As SettingsContext, properties As SettingsPropertyCollection) As SettingsPropertyValueCollection
            Dim values As New SettingsPropertyValueCollection
            ' ToDictionary throws on a repeated name, and the upsert's conflict key (user_name,
            ' property_name) keeps names unique for each user.
            Dim stored = Query("select property_name, property_value from profile_values where user_name = @p0", context("UserName")) _
                .Rows.Cast(Of DataRow).ToDictionary(Function(row) row(0).ToString(), Function(row) row(1))
            For Each [property] As SettingsProperty In properties
                Dim value As New SettingsPropertyValue([property])
                ' Values are stored as text, so ChangeType parses them back, turning "42" into 42
                ' for an Integer; a missing value is a new instance, which is 0 for Integer.
                value.PropertyValue = If(stored.ContainsKey([property].Name), Convert.ChangeType(stored([property].Name), [property].PropertyType),
                                         Activator.CreateInstance([property].PropertyType))
                ' The loaded value is marked unchanged, so it counts as modified only after a
                ' setter runs.
                value.IsDirty = False
                values.Add(value)
            Next
            Return values
        End Function

        Public Overrides Sub SetPropertyValues(context As SettingsContext, values As SettingsPropertyValueCollection)
            ' Values of users who are not signed in are not written.
            If Not CBool(context("IsAuthenticated")) Then Return
            ' Each value is written with its own statement and connection, so a failure midway
            ' leaves the earlier values saved.
            For Each value As SettingsPropertyValue In values
                ' Inserts the value or, when the user already has that property, replaces it; the
                ' value is stored as Convert.ToString text, and Scalar's result is ignored.
                Scalar("insert into profile_values (user_name, property_name, property_value) values (@p0, @p1, @p2) " &
                      "on conflict (user_name, property_name) do update set property_value = excluded.property_value",
                      context("UserName"), value.Name, Convert.ToString(value.PropertyValue))
            Next
        End Sub

        ''' <summary>
        ''' Only one user's values are read and written, and the delete, count, list and search
        ''' members all throw NotSupportedException for any caller.
        ''' </summary>
        Public Overrides Function DeleteProfiles(profiles As ProfileInfoCollection) As Integer
            Throw New NotSupportedException()
        End Function

        Public Overrides Function DeleteProfiles(usernames() As String) As Integer
            Throw New NotSupportedException()
        End Function

        Public Overrides Function DeleteInactiveProfiles(authenticationOption As ProfileAuthenticationOption, userInactiveSinceDate As Date) As Integer
            Throw New NotSupportedException()
        End Function

        Public Overrides Function GetNumberOfInactiveProfiles(authenticationOption As ProfileAuthenticationOption, userInactiveSinceDate As Date) As Integer
            Throw New NotSupportedException()
        End Function

        Public Overrides Function GetAllProfiles(authenticationOption As ProfileAuthenticationOption, pageIndex As Integer, pageSize As Integer, ByRef totalRecords As Integer) As ProfileInfoCollection
            Throw New NotSupportedException()
        End Function

        Public Overrides Function GetAllInactiveProfiles(authenticationOption As ProfileAuthenticationOption, userInactiveSinceDate As Date, pageIndex As Integer, pageSize As Integer, ByRef totalRecords As Integer) As ProfileInfoCollection
            Throw New NotSupportedException()
        End Function

        Public Overrides Function FindProfilesByUserName(authenticationOption As ProfileAuthenticationOption, usernameToMatch As String, pageIndex As Integer, pageSize As Integer, ByRef totalRecords As Integer) As ProfileInfoCollection
            Throw New NotSupportedException()
        End Function

        Public Overrides Function FindInactiveProfilesByUserName(authenticationOption As ProfileAuthenticationOption, usernameToMatch As String, userInactiveSinceDate As Date, pageIndex As Integer, pageSize As Integer, ByRef totalRecords As Integer) As ProfileInfoCollection
            Throw New NotSupportedException()
        End Function

    End Class

End Namespace
