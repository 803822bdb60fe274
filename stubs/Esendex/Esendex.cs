// Stand-in for the Esendex SMS SDK (namespaces com.esendex.sdk.*), which no package registry serves.
// Only the members the program calls are here. Nothing is sent: each message is written to a local
// outbox folder (environment variable ESENDEX_OUTBOX, else <temp>/esendex-outbox), one folder per
// batch and one text file per message, and the sent-messages service reads them back from there.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;

namespace com.esendex.sdk.core
{
    /// <summary>Delivery states of a message (names used by both versions of the program's screens).</summary>
    public enum MessageStatus
    {
        Unknown, Submitting, Submitted, Accepted, Pending, Sent, Delivered, Received, Read,
        Expired, Failed, DeleveryFailed, Rejected, Error, Cancelled, Killed,
    }

    public class FailureReason
    {
        public int Code { get; set; }
        public string Description { get; set; }
    }

    public class Contact
    {
        public string PhoneNumber { get; set; }
    }

    /// <summary>The local outbox that takes the place of the gateway.</summary>
    internal static class Outbox
    {
        internal static string Folder
        {
            get
            {
                var dir = Environment.GetEnvironmentVariable("ESENDEX_OUTBOX");
                if (string.IsNullOrEmpty(dir)) dir = Path.Combine(Path.GetTempPath(), "esendex-outbox");
                return dir;
            }
        }

        internal static Guid Store(Guid batchId, IEnumerable<messaging.SmsMessage> messages, string accountReference, DateTime? sendAt)
        {
            if (string.IsNullOrEmpty(accountReference))
                throw new ArgumentException("Account reference is required.", nameof(accountReference));
            var dir = Path.Combine(Folder, batchId.ToString());
            Directory.CreateDirectory(dir);
            foreach (var m in messages)
            {
                if (string.IsNullOrEmpty(m.Recipients)) throw new ArgumentException("A message has no recipient.");
                var text = new StringBuilder();
                text.Append("To: ").Append(m.Recipients).Append('\n');
                text.Append("Account: ").Append(accountReference).Append('\n');
                text.Append("SendAt: ").Append(sendAt.HasValue ? sendAt.Value.ToString("o") : "").Append('\n');
                text.Append("Status: ").Append(MessageStatus.Submitted).Append('\n');
                text.Append('\n').Append(m.Body);
                File.WriteAllText(Path.Combine(dir, Guid.NewGuid() + ".txt"), text.ToString(), Encoding.UTF8);
            }
            return batchId;
        }
    }
}

namespace com.esendex.sdk.messaging
{
    public class SmsMessage
    {
        public SmsMessage(string recipients, string body, string accountReference)
        {
            Recipients = recipients;
            Body = body;
            AccountReference = accountReference;
        }

        public string Recipients { get; set; }
        public string Body { get; set; }
        public string AccountReference { get; set; }
    }

    public class SmsMessageCollection
    {
        public SmsMessageCollection(IEnumerable<SmsMessage> messages, string accountReference)
        {
            Items = new List<SmsMessage>(messages);
            AccountReference = accountReference;
        }

        public List<SmsMessage> Items { get; private set; }
        public string AccountReference { get; set; }
        public DateTime? SendAt { get; set; }
    }

    public class MessagingResult
    {
        public Guid BatchId { get; set; }
    }

    public class MessagingService
    {
        /// <summary>
        /// The username and password are ignored here, so wrong credentials never fail; the Esendex
        /// SDK uses them to authenticate each request to its API.
        /// </summary>
        public MessagingService(string username, string password) { }

        public MessagingResult SendMessage(SmsMessage message)
        {
            var id = core.Outbox.Store(Guid.NewGuid(), new[] { message }, message.AccountReference, null);
            return new MessagingResult { BatchId = id };
        }

        public MessagingResult SendMessages(SmsMessageCollection messages)
        {
            var id = core.Outbox.Store(Guid.NewGuid(), messages.Items, messages.AccountReference, messages.SendAt);
            return new MessagingResult { BatchId = id };
        }
    }
}

namespace com.esendex.sdk.sent
{
    using com.esendex.sdk.core;

    public class SentMessage
    {
        public Contact Recipient { get; set; }
        public MessageStatus Status { get; set; }
        public FailureReason FailureReason { get; set; }
        public string Body { get; set; }
    }

    public class SentMessageCollection
    {
        public List<SentMessage> Messages { get; } = new List<SentMessage>();
    }

    public class SentService
    {
        /// <summary>
        /// As in MessagingService, the credentials are ignored and never checked.
        /// </summary>
        public SentService(string username, string password) { }

        /// <summary>Reads back the messages of a batch from the outbox; an unknown batch has none.</summary>
        public SentMessageCollection GetBatchMessages(Guid batchId)
        {
            var result = new SentMessageCollection();
            var dir = Path.Combine(Outbox.Folder, batchId.ToString());
            if (!Directory.Exists(dir)) return result;
            foreach (var file in Directory.GetFiles(dir, "*.txt").OrderBy(f => File.GetLastWriteTimeUtc(f)))
            {
                // Store always writes Status Submitted and nothing later changes the file, so
                // every message read back stays Submitted and FailureReason stays null. Screens
                // never see a delivered or failed state here, whereas the Esendex service reports
                // the status the gateway gives.
                var msg = new SentMessage { Recipient = new Contact(), Status = MessageStatus.Submitted };
                var lines = File.ReadAllText(file, Encoding.UTF8).Split('\n');
                int i = 0;
                for (; i < lines.Length && lines[i].Length > 0; i++)
                {
                    var line = lines[i];
                    if (line.StartsWith("To: ")) msg.Recipient.PhoneNumber = line.Substring(4);
                    else if (line.StartsWith("Status: ")) msg.Status = (MessageStatus)Enum.Parse(typeof(MessageStatus), line.Substring(8));
                }
                msg.Body = string.Join("\n", lines.Skip(i + 1));
                result.Messages.Add(msg);
            }
            return result;
        }
    }
}
