/*
 * Wraps the HTTP status that the client's request methods return. Result<T> adds the deserialized
 * body, which stays default when the request failed.
 */
using System.Net;

namespace TorviTra.RestClient
{
  public class Result
  {
    public HttpStatusCode StatusCode { get; set; }

    public Result(HttpStatusCode statusCode)
    {
      StatusCode = statusCode;
    }

    /// <summary>
    /// The 2xx range is inclusive, so 204 counts as success and 302 does not.
    /// </summary>
    public bool IsSuccessStatusCode => (int)StatusCode >= 200 && (int)StatusCode <= 299;
  }

  public class Result<T> : Result
  {
    public T Value { get; set; }

    public Result(HttpStatusCode statusCode, T value) : base(statusCode)
    {
      Value = value;
    }

    public Result(HttpStatusCode statusCode) : this(statusCode, default) { }
  }
}
