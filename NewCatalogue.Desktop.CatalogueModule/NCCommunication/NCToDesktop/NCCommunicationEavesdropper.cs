/*
 * Watches browser responses and passes the body of each response whose request matches any
 * configured route to a callback, after parsing it from JSON into Tin. Responses without a
 * request, or matching no rule, are ignored. For a matched response the whole output stream is
 * read as UTF-8 text, so a body that is not valid JSON for Tin makes the deserializer throw out of
 * Process.
 */
using System.Collections.Generic;
using System.IO;
using System.Text;
using EO.WebBrowser;
using Newtonsoft.Json;

namespace NewCatalogue.Desktop.CatalogueModule.NCCommunication.NCToDesktop
{
    public class NCCommunicationEavesdropper<Tin> : INCCommunicationEavesdropper
    {
        public delegate void EavesdropperDelegate(Tin input);

        private List<RequestRuleMatcher> _requestMatchers;
        private EavesdropperDelegate _eavesdropperDelegate;

        public NCCommunicationEavesdropper(List<RequestRuleMatcher> requestMatchers, EavesdropperDelegate eavesdropperDelegate)
        {
            _requestMatchers = requestMatchers;
            _eavesdropperDelegate = eavesdropperDelegate;
        }

        public void Process(ResponseEventArgs e)
        {
            if (e.Request == null)
            {
                return;
            }

            if (!MatchRequest(e.Request))
            {
                return;
            }

            //All the input/output communication with National Catalogue is done via JSON strings
            string jsonString = new StreamReader(e.Response.OutputStream, Encoding.UTF8).ReadToEnd();
            Tin output = JsonConvert.DeserializeObject<Tin>(jsonString);
            _eavesdropperDelegate(output);
        }

        private bool MatchRequest(Request request)
        {
            // Rules are tried in list order and the first match decides; an empty list matches
            // nothing.
            foreach (RequestRuleMatcher item in _requestMatchers)
            {
                if (item.Match(request))
                {
                    return true;
                }
            }

            return false;
        }
    }
}
