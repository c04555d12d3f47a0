/*
 * Adds a parameter from a nullable value type, passing DBNull.Value when it has no value so the
 * command sends SQL NULL.
 */
namespace LORLALIN.Extension
{
    using System;
    using System.Data.SqlClient;

    public static class SqlParameterExtender
    {
        public static SqlParameter AddWithValue<T>(this SqlParameterCollection parameters, string parameterName, T? value) where T : struct
        {
            if (value.HasValue)
            {
                return parameters.AddWithValue(parameterName, value.Value);
            }
            else
            {
                return parameters.AddWithValue(parameterName, DBNull.Value);
            }
        }
    }
}
