/*
 * Represents message type 200, which pairs a request id with the name of an extended request and
 * gives a readable form of both through ToString. The static EnterpriseDomain value is set once by
 * the static constructor, before the class is first used.
 */
namespace ExtendedMessages;
using System;
using System.Text;
using EnterpriseDT.Net.Ssh.Tallelio.SSHC;
internal class ExtendedRequestMessage : global::EnterpriseDT.Net.Ftp.Ssh.SFTPMessage
{
       /// <summary>
       /// A mutable static shared by all instances. It is assigned in the static constructor, so
       /// reads see that value unless other code reassigns it.
       /// </summary>
       internal static string EnterpriseDomain;

       private string extendedRequest;

       internal override string Name
       {
               get
               {
                       return "SSH_FXP_EXTENDED";
               }
       }

       internal string GetExtendedRequest()
       {
               return extendedRequest;
       }

       public ExtendedRequestMessage(int requestId, string request)
               : base(200)
       {
               SetRequestId(requestId);
               extendedRequest = request;
       }

       public override string ToString()
       {
               StringBuilder stringBuilder = new StringBuilder(base.ToString());
               stringBuilder.Append(global::System.Environment.NewLine).Append("extendedRequest=").Append(extendedRequest);
               return stringBuilder.ToString();
       }

       static ExtendedRequestMessage()
       {
               EnterpriseDomain = "@enterprisedt.com";
       }
}
