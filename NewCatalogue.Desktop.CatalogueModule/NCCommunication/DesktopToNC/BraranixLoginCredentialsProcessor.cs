/*
 * Captures the user name and password submitted on the login page, saves them once navigation
 * reaches a URL containing desktopApplicationMode, and fills them into the login form on later
 * visits. The three callbacks share state through the two extracted fields. OnBeforeRequestLoad
 * sets the fields from the form POST, OnBeforeNavigate hands them to the credentials manager, and
 * OnLoadCompleted reads back whatever the manager has saved. A login page is recognised when the
 * configured URL appears anywhere in its address.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Text;
using EO.WebBrowser;
using Newtonsoft.Json;
using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Authentication;
using WebView = EO.WebBrowser.WebView;

namespace NewCatalogue.Desktop.CatalogueModule.NCCommunication.DesktopToNC
{
    public class BraranixLoginCredentialsProcessor : IRequestProcessor
    {
        private string _loginUrl;
        /// <summary>
        /// These hold the last captured values until the next capture. They start as null, so
        /// navigating to the target URL before any login saves null credentials.
        /// </summary>
        private string _extractedUsername;
        private string _extractedPassword;

        private IUserCredentialsManager _userCredentialsManager;

        public BraranixLoginCredentialsProcessor(string loginUrl, IUserCredentialsManager userCredentialsManager)
        {
            _loginUrl = loginUrl;
            _userCredentialsManager = userCredentialsManager;
        }

        public void OnBeforeNavigate(string url)
        {
            // Saves on each such navigation, overwriting the stored credentials with the fields'
            // current values.
            if (MatchesNewCatalogUrl(url))
            {
                Interfaces.DataStructures.UserCredentials userCredentials = new Interfaces.DataStructures.UserCredentials()
                {
                    UserName = _extractedUsername,
                    Password = _extractedPassword,
                };
                _userCredentialsManager.SaveCredentials(userCredentials);
            }
        }

        public void OnBeforeRequestLoad(Request request)
        {
            if (MatchesLoginUrl(request.Url) && request.Method == "POST")
            {
                if (request.PostData != null)
                {
                    // Each post data element is decoded with the system's default code page. The
                    // first element holding both field names is treated as the login form.
                    List<string> postDataList = request.PostData
                        .Select((x) => Encoding.Default.GetString(x.Data))
                        .ToList();

                    var loginCredentialsPostData = postDataList
                        .FirstOrDefault((x) => x.Contains("_username") && x.Contains("_password"));
                    if (!string.IsNullOrEmpty(loginCredentialsPostData))
                    {
                        List<string> postDataRows = loginCredentialsPostData.Split("&".ToCharArray()).ToList();
                        foreach (var item in postDataRows)
                        {
                            // Matching is by substring, so any field whose name contains _username
                            // counts, and a later such field overwrites an earlier one.
                            if (item.Contains("_username"))
                            {
                                _extractedUsername = GetParameterValue(item);
                            }

                            if (item.Contains("_password"))
                            {
                                _extractedPassword = GetParameterValue(item);
                            }
                        }
                    }
                }
            }
        }

        public void OnLoadCompleted(string url, WebView webView)
        {
            if (MatchesLoginUrl(url) )
            {
                Interfaces.DataStructures.UserCredentials savedCredentials = _userCredentialsManager.GetSavedCredentials();
                if (savedCredentials != null)
                {
                    // Serializing the value as JSON produces a quoted, escaped script string
                    // literal, so quotes or backslashes in the name or password cannot end the
                    // literal early. A null value becomes an empty string.
                    string javaScriptToCompleteUserName = "document.getElementsByName('_username')[0].value = " + JsonConvert.SerializeObject(savedCredentials.UserName ?? "") + "; ";
                    ExecuteJavaScript(javaScriptToCompleteUserName, webView);
                    string javaScriptToCompletePassword = "document.getElementsByName('_password')[0].value = " + JsonConvert.SerializeObject(savedCredentials.Password ?? "") + "; ";
                    ExecuteJavaScript(javaScriptToCompletePassword, webView);
                }
            }
        }

        private bool MatchesLoginUrl(string input)
        {
            return !string.IsNullOrEmpty(input) && input.Contains(_loginUrl);
        }

        private bool MatchesNewCatalogUrl(string input)
        {
            return !string.IsNullOrEmpty(input) && input.Contains("desktopApplicationMode");
        }

        private string GetParameterValue(string parameter)
        {
            // Takes the text between the first and second equals sign of the pair, then
            // URL-decodes it, which also turns plus signs into spaces.
            string encodedValue = parameter.Split("=".ToCharArray()).ToList()[1];
            string decodedValue = WebUtility.UrlDecode(encodedValue);
            return decodedValue;
        }

        private void ExecuteJavaScript(string scriptToExecute, WebView webView)
        {
            webView.EvalScript(scriptToExecute);
        }
    }
}
