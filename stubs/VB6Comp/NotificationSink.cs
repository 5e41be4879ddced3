// Stand-in for the VB6Comp NotificationSink component: whoever holds the sink (the external
// editor) calls Notification, and the sink raises OnNotified with the message id to its handlers.
namespace VB6Comp
{
    public class NotificationSinkStandIn : NotificationSink
    {
        public event __NotificationSink_OnNotifiedEventHandler OnNotified;

        public void Notification(ref int MsgId)
        {
            OnNotified?.Invoke(ref MsgId);
        }
    }
}
