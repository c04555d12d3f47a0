/*
 * Matches a request when its URL contains the configured route text, and writes every checked URL
 * with a timestamp to the console.
 */
using System;
using EO.WebBrowser;

namespace NewCatalogue.Desktop.CatalogueModule.NCCommunication.NCToDesktop
{
    public class RequestRuleMatcher
    {
        public string MatchedRoute { get; }

        public RequestRuleMatcher(string matchedRoute)
        {
            MatchedRoute = matchedRoute;
        }

        public bool Match(Request request)
        {
            Console.WriteLine($"Request: {DateTime.Now}, { request.Url }");
            
            // Uses culture-sensitive IndexOf. An empty route matches every non-blank URL, while a
            // null route makes IndexOf throw ArgumentNullException.
            if (!string.IsNullOrWhiteSpace(request.Url) && (request.Url.IndexOf(MatchedRoute)) > -1 )
            {
                return true;
            }

            return false;
        }
    }
}
