namespace ErrorCodes;

/// <summary>
/// Pairs a numeric error code with its text for display.
/// </summary>
internal class ErrorCodeInfo
{
       private int errorCode;

       private string message;

       /// <summary> Constructor </summary>
       internal ErrorCodeInfo(int code, string text)
       {
               errorCode = code;
               message = text;
       }

       /// <summary> Create a string representing the object</summary>
       public override string ToString()
       {
               // Example: text "No such file" and code 2 give "No such file [errorcode=2]".
               return message + " [errorcode=" + errorCode + "]";
       }
}
