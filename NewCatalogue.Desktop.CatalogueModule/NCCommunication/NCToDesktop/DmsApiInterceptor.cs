/*
 * Four EO.WebBrowser ResourceHandler variants that answer browser requests locally instead of
 * letting them go to the network. Each builds a RequestRuleMatcher from the route given to its
 * constructor and uses it in Match; the browser then calls ProcessRequest, which runs the supplied
 * delegate. The variants differ only in how data flows: no input or output, a JSON request body
 * read into Tin, Tin in with a JSON Tout written back, or a JSON Tout with no input. Any exception
 * from decoding, the delegate or serialization is caught and passed, with the matcher's
 * MatchedRoute, to the exception handler, so it never reaches the browser.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using EO.WebBrowser;
using Newtonsoft.Json;
using System.Text;

namespace NewCatalogue.Desktop.CatalogueModule.NCCommunication.NCToDesktop
{
    /// <summary>
    /// Fire-and-forget variant: the request body is ignored and no response body is written.
    /// </summary>
    public class DmsApiInterceptor : ResourceHandler
    {
        private RequestRuleMatcher _ruleMatcher;
        private InterceptorDelegate _interceptorDelegate;
        private HandleInterceptionExceptionDelegate _exceptionHandler;

        public delegate void InterceptorDelegate();

        public DmsApiInterceptor(string interceptedRoute, InterceptorDelegate interceptorDelegate, HandleInterceptionExceptionDelegate exceptionHandler) : base(90, 10240)
        {
            _ruleMatcher = new RequestRuleMatcher(interceptedRoute);
            _interceptorDelegate = interceptorDelegate;
            _exceptionHandler = exceptionHandler;
        }

        public override bool Match(Request request)
        {
            return _ruleMatcher.Match(request);
        }

        public override void ProcessRequest(Request request, Response response)
        {
            try
            {
                _interceptorDelegate.Invoke();
            }
            catch (Exception e)
            {
                _exceptionHandler.Invoke(_ruleMatcher.MatchedRoute, e);
            }
        }
    }

    /// <summary>
    /// Input-only variant: the request body is read as UTF-8 JSON into Tin, and nothing is written
    /// to the response.
    /// </summary>
    public class DmsApiInterceptor<Tin> : ResourceHandler
    {
        private RequestRuleMatcher _ruleMatcher;
        private InterceptorDelegate _interceptorDelegate;
        private HandleInterceptionExceptionDelegate _exceptionHandler;

        public delegate void InterceptorDelegate(Tin input);

        public DmsApiInterceptor(string interceptedRoute, InterceptorDelegate interceptorDelegate, HandleInterceptionExceptionDelegate exceptionHandler) : base(90, 10240)
        {
            _ruleMatcher = new RequestRuleMatcher(interceptedRoute);
            _interceptorDelegate = interceptorDelegate;
            _exceptionHandler = exceptionHandler;
        }

        public override bool Match(Request request)
        {
            return _ruleMatcher.Match(request);
        }

        public override void ProcessRequest(Request request, Response response)
        {
            try
            {
                // The bytes of every post-data item are joined in order before decoding, so a body
                // split across items is decoded as one JSON text, even where the split falls
                // inside a multi-byte UTF-8 character.
                var requestBytes = new List<byte>();
                request.PostData.ToList().ForEach((x) =>
                {
                    requestBytes.AddRange(x.Data);
                });

                var input = JsonConvert.DeserializeObject<Tin>(Encoding.UTF8.GetString(requestBytes.ToArray(), 0, requestBytes.Count));

                _interceptorDelegate.Invoke(input);
            }
            catch (Exception e)
            {
                _exceptionHandler.Invoke(_ruleMatcher.MatchedRoute, e);
            }
        }
    }

    /// <summary>
    /// Request/response variant: Tin comes from the request body, and the delegate's Tout is sent
    /// back as JSON.
    /// </summary>
    public class DmsApiInterceptor<Tin, Tout> : ResourceHandler
    {
        private RequestRuleMatcher _ruleMatcher;
        private InterceptorDelegate _interceptorDelegate;
        private HandleInterceptionExceptionDelegate _exceptionHandler;

        public delegate Tout InterceptorDelegate(Tin input);

        public DmsApiInterceptor(string interceptedRoute, InterceptorDelegate interceptorDelegate, HandleInterceptionExceptionDelegate exceptionHandler) : base(90, 10240)
        {
            _ruleMatcher = new RequestRuleMatcher(interceptedRoute);
            _interceptorDelegate = interceptorDelegate;
            _exceptionHandler = exceptionHandler;
        }

        public override bool Match(Request request)
        {
            return _ruleMatcher.Match(request);
        }

        public override void ProcessRequest(Request request, Response response)
        {
            try
            {
                Tin input;

                // Only the first post-data item is decoded, limited to its DataLength; a request
                // with no items makes First throw, which the catch hands to the exception handler.
                PostDataItem postDataItem = request.PostData.First();
                input = JsonConvert.DeserializeObject<Tin>(Encoding.UTF8.GetString(postDataItem.Data, 0, postDataItem.DataLength));

                Tout output = _interceptorDelegate.Invoke(input);
                const string contentType = "application/json;charset=utf-8";

                response.ContentType = contentType;
                // The Cache-Control value tells the browser not to store or reuse this answer, so
                // each call reaches the delegate again.
                response.Headers.Add("Cache-Control", "no-store,no-cache");

                // Serialization and encoding finish before the single Write, so a failure in
                // either leaves the output stream untouched.
                var serializedOutput = JsonConvert.SerializeObject(output);
                var outputBytes = Encoding.UTF8.GetBytes(serializedOutput);
                response.OutputStream.Write(outputBytes, 0, outputBytes.Length);
            }
            catch (Exception e)
            {
                _exceptionHandler.Invoke(_ruleMatcher.MatchedRoute, e);
            }
        }
    }

    /// <summary>
    /// Output-only variant: the request body is ignored, and the delegate's result is returned as
    /// UTF-8 JSON with the same headers as the Tin/Tout variant.
    /// </summary>
    public class DmsApiOutputInterceptor<Tout> : ResourceHandler
    {
        private RequestRuleMatcher _ruleMatcher;
        private InterceptorDelegate _interceptorDelegate;
        private HandleInterceptionExceptionDelegate _exceptionHandler;

        public delegate Tout InterceptorDelegate();

        public DmsApiOutputInterceptor(string interceptedRoute, InterceptorDelegate interceptorDelegate, HandleInterceptionExceptionDelegate exceptionHandler) : base(90, 10240)
        {
            _ruleMatcher = new RequestRuleMatcher(interceptedRoute);
            _interceptorDelegate = interceptorDelegate;
            _exceptionHandler = exceptionHandler;
        }

        public override bool Match(Request request)
        {
            return _ruleMatcher.Match(request);
        }

        public override void ProcessRequest(Request request, Response response)
        {
            try
            {
                Tout output = _interceptorDelegate.Invoke();
                const string contentType = "application/json;charset=utf-8";

                response.ContentType = contentType;
                response.Headers.Add("Cache-Control", "no-store,no-cache");

                var serializedOutput = JsonConvert.SerializeObject(output);
                var outputBytes = Encoding.UTF8.GetBytes(serializedOutput);
                response.OutputStream.Write(outputBytes, 0, outputBytes.Length);
            }
            catch (Exception e)
            {
                _exceptionHandler.Invoke(_ruleMatcher.MatchedRoute, e);
            }
        }
    }
}
