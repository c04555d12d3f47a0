/*
 * Carries an external cart id as a plain public field without JSON attributes.
 */
namespace NewCatalogue.Desktop.Interfaces.DataStructures
{
    public class ExtendedParameters
    {
        public string externalCartId;
    }
}
