/*
 * Pairs a kind of work with a decimal price and a separate currency string.
 */
namespace NewCatalogue.Desktop.Interfaces.DataStructures
{
    public class KindOfWorkSettings
    {
        public string KindOfWork;
        public decimal Price;
        public string Currency;
    }
}
