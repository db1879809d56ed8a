/*
 * Immutable pair of timeouts built through the nested Builder; Build copies the builder's values,
 * so later changes to the builder don't affect a built instance. RestRequestBuilder.SetTimeout
 * copies both onto the RestSharp request in milliseconds, so a value never set on the builder is
 * applied as 0.
 */
namespace Adobe.PDFServicesSDK.core.http
{
    public class HttpConfigParams
    {
        private readonly int timeout;
        private readonly int readWriteTimeout;


        public HttpConfigParams(Builder builder)
        {
            timeout = builder.Timeout;
            readWriteTimeout = builder.ReadWriteTimeout;
        }

        public int Timeout => timeout;

        public int ReadWriteTimeout => readWriteTimeout;

        public class Builder
        {

            private int timeout;
            private int readWriteTimeout;

            public int Timeout => timeout;

            public int ReadWriteTimeout => readWriteTimeout;

            public Builder WithTimeout(int timeout)
            {
                this.timeout = timeout;
                return this;
            }

            public Adobe.PDFServicesSDK.core.http.HttpConfigParams.Builder WithReadWriteTimeout(int readWriteTimeout)
            {
                this.readWriteTimeout = readWriteTimeout;
                return this;
            }

            public HttpConfigParams Build()
            {
                return new HttpConfigParams(this);
            }
        }

    }
}
