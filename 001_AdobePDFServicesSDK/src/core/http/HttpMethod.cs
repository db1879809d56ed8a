/*
 * Maps a method name to RestSharp's Method enum. Matching is case-sensitive, so "post" or "DELETE"
 * falls back to GET, and a null name throws from ContainsKey.
 */
using System.Collections.Generic;
using RestSharp;

namespace Adobe.PDFServicesSDK.core.http
{
    internal class HttpMethod
    {
        private static readonly Dictionary<string, Method> methodMap;
        
        static HttpMethod()
        {
            methodMap = new Dictionary<string, Method>
            {
                {"POST", Method.POST},
                {"GET", Method.GET},
                {"PUT", Method.PUT}
            };
        }

        public static Method GetHttpMethod(string method)
        {
            if (methodMap.ContainsKey(method))
            {
                return methodMap[method];
            }
            return Method.GET;
        }
    }
}
