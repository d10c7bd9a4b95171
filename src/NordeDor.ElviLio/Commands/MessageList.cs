/*
 * Keeps chat messages in a list and raises OnChatAdded when an added message's SendCode is not
 * NoSend. Add appends, IndexOf searches, and the indexer and Count read whatever list Messages
 * currently holds.
 */
using System;
using System.Collections.Generic;

namespace NordeDor.ElviLio.Commands
{
    public class MessageList
    {
        public delegate void AddedEventHandler();
        private List<Chat> _chatMessages;
        public int Count
        {
            get
            {
                return _chatMessages.Count;
            }
        }

        public Chat this[int index]
        {
            get
            {
                return _chatMessages[index];
            }
        }

        public List<Chat> Messages
        {
            get
            {
                return _chatMessages;

            }
            set
            {
                _chatMessages = value;
            }
        }

        public event AddedEventHandler OnChatAdded;

        public MessageList()
        {
            _chatMessages = new List<Chat>();
        }

        /// <summary>
        /// Returns the count after adding, which is a one-based position. The first message returns
        /// 1, while IndexOf on it returns 0. A message with SendCode NoSend is stored but raises no
        /// event.
        /// </summary>
        public int  Add(Chat chatIn)
        {
            _chatMessages.Add(chatIn);
            int messageIndex = _chatMessages.Count;
            if (chatIn.SendCode!=SCode.NoSend)
            {
                ChatAdded();
            }
            return messageIndex;
        }

        private void ChatAdded()
        {
            // Skips the call when no handler is subscribed, so adding a message without listeners
            // does not throw.
            if (OnChatAdded != null)
            {
                OnChatAdded.Invoke();
            }
        }

        public int IndexOf(Chat chatIn)
        {
            return _chatMessages.IndexOf(chatIn);
        }
    }
}
