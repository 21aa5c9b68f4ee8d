/*
 * Keeps three maps from a code to the login keys subscribed to it (market picture and market watch
 * by script code, index by common token) and a list of known login keys. It also keeps a map from
 * script code to common token, taken from the scripts that market picture and market watch
 * subscriptions carry. A single lock guards all of these. The index-broadcast flag is the only
 * state kept outside that lock.
 */
using System;
using System.Collections.Generic;

namespace BSEINXDirectController
{
    /// <summary>
    /// Which connected clients (by login key) want which broadcasts. Called from the client message
    /// thread, the socket callbacks and the feed thread, so every member locks; the Get* methods
    /// return copies the caller may keep.
    /// </summary>
    public class SubscriptionCollection
    {
        private readonly object mobjLock = new object();
        private List<string> mobjLoginKeys = new List<string>();
        private Dictionary<long, List<string>> mobjMarketPicture = new Dictionary<long, List<string>>();
        private Dictionary<long, List<string>> mobjMarketWatch = new Dictionary<long, List<string>>();
        private Dictionary<int, List<string>> mobjIndex = new Dictionary<int, List<string>>();
        /// <summary>
        /// Holds the last token parsed for each script code. Entries are never removed, not even on
        /// close or disconnect, so the token lasts after every client has unsubscribed.
        /// </summary>
        private Dictionary<long, int> mobjCommonTokens = new Dictionary<long, int>();
        /// <summary>
        /// Volatile, so a value written on one thread is seen on another without taking mobjLock.
        /// </summary>
        private volatile bool mblnGetIndexBCast;

        /// <summary>Set while clients want the full index broadcast (OPENINDEX / CLOSEINDEX).</summary>
        public bool GetIndexBCast
        {
            get { return mblnGetIndexBCast; }
            set { mblnGetIndexBCast = value; }
        }

        public void AddNewLoginKey(string pstrLoginKey)
        {
            lock (mobjLock)
            {
                // A repeated login is ignored, so each key appears once. This matters because
                // List.Remove in DisConnectClient removes only the first match.
                if (!mobjLoginKeys.Contains(pstrLoginKey))
                {
                    mobjLoginKeys.Add(pstrLoginKey);
                }
            }
        }

        public void DisConnectClient(string pstrLoginKey)
        {
            lock (mobjLock)
            {
                mobjLoginKeys.Remove(pstrLoginKey);
                // Lists left empty stay in the dictionaries. GetKeys then returns an empty copy
                // for them, the same as for an unknown code.
                foreach (List<string> lobjKeys in mobjMarketPicture.Values)
                    lobjKeys.Remove(pstrLoginKey);
                foreach (List<string> lobjKeys in mobjMarketWatch.Values)
                    lobjKeys.Remove(pstrLoginKey);
                foreach (List<string> lobjKeys in mobjIndex.Values)
                    lobjKeys.Remove(pstrLoginKey);
            }
        }

        public void AddMarketPictureScriptCodeOpenMessage(string pstrLoginKey, long plngScriptCode, string pstrScript)
        {
            AddKey(mobjMarketPicture, plngScriptCode, pstrLoginKey, pstrScript);
        }

        public void RemoveMarketPictureScriptCodeOnCloseMessage(string pstrLoginKey, long plngScriptCode, string pstrScript)
        {
            RemoveKey(mobjMarketPicture, plngScriptCode, pstrLoginKey);
        }

        public void AddMarketWatchScriptCodeOpenMessage(string pstrLoginKey, long plngScriptCode, string pstrScript)
        {
            AddKey(mobjMarketWatch, plngScriptCode, pstrLoginKey, pstrScript);
        }

        public void RemoveMarketWatchScriptCodeOnCloseMessage(string pstrLoginKey, long plngScriptCode, string pstrScript)
        {
            RemoveKey(mobjMarketWatch, plngScriptCode, pstrLoginKey);
        }

        public void AddIndexOpenMessage(string pstrLoginKey, int pintCommonToken, string pstrScript)
        {
            // Passing null skips the token map, so index subscriptions never change what
            // GetCommonToken returns.
            AddKey(mobjIndex, pintCommonToken, pstrLoginKey, null);
        }

        public void RemoveIndexCloseMessage(string pstrLoginKey, int pintCommonToken, string pstrScript)
        {
            RemoveKey(mobjIndex, pintCommonToken, pstrLoginKey);
        }

        public List<string> GetClientCollectionForMarketByPrice60(long plngScriptCode)
        {
            return GetKeys(mobjMarketPicture, plngScriptCode);
        }

        public List<string> GetClientCollectionForMarketWatch61(long plngScriptCode)
        {
            return GetKeys(mobjMarketWatch, plngScriptCode);
        }

        public List<string> GetClientCollectionForConciseIndex69(int pintCommonToken)
        {
            return GetKeys(mobjIndex, pintCommonToken);
        }

        public List<string> GetAllClient()
        {
            lock (mobjLock)
            {
                return new List<string>(mobjLoginKeys);
            }
        }

        /// <summary>
        /// The common token of an instrument, taken from the script (CommonToken^Exchange^Market^
        /// ScriptCode^X) a client subscribed with; 0 while nobody has.
        /// </summary>
        internal int GetCommonToken(long plngScriptCode)
        {
            lock (mobjLock)
            {
                int lintCommonToken;
                // When the code is absent, TryGetValue leaves the out value at 0, and that 0 is
                // returned.
                mobjCommonTokens.TryGetValue(plngScriptCode, out lintCommonToken);
                return lintCommonToken;
            }
        }

        private void AddKey<T>(Dictionary<T, List<string>> pobjCollection, T pobjCode, string pstrLoginKey, string pstrScript)
        {
            lock (mobjLock)
            {
                List<string> lobjKeys;
                if (!pobjCollection.TryGetValue(pobjCode, out lobjKeys))
                {
                    lobjKeys = new List<string>();
                    pobjCollection.Add(pobjCode, lobjKeys);
                }
                // A second open from the same client for the same code adds no second entry, so
                // one close removes that client fully.
                if (!lobjKeys.Contains(pstrLoginKey))
                {
                    lobjKeys.Add(pstrLoginKey);
                }
                int lintCommonToken;
                // Only the text before the first '^' is parsed: "123^1^2^500^X" gives 123. Text
                // that is empty, not numeric or out of Int32 range leaves the map unchanged. A
                // later subscription with a different token overwrites the earlier one.
                if (pstrScript != null && int.TryParse(pstrScript.Split('^')[0], out lintCommonToken))
                {
                    // Convert.ToInt64 turns the generic key into the long key of mobjCommonTokens.
                    // Both callers that pass a script already use long codes.
                    mobjCommonTokens[Convert.ToInt64(pobjCode)] = lintCommonToken;
                }
            }
        }

        private void RemoveKey<T>(Dictionary<T, List<string>> pobjCollection, T pobjCode, string pstrLoginKey)
        {
            lock (mobjLock)
            {
                List<string> lobjKeys;
                if (pobjCollection.TryGetValue(pobjCode, out lobjKeys))
                {
                    // A code or login key that was never added is ignored.
                    lobjKeys.Remove(pstrLoginKey);
                }
            }
        }

        private List<string> GetKeys<T>(Dictionary<T, List<string>> pobjCollection, T pobjCode)
        {
            lock (mobjLock)
            {
                List<string> lobjKeys;
                if (pobjCollection.TryGetValue(pobjCode, out lobjKeys))
                {
                    // The copy is made inside the lock, so the caller can iterate it while other
                    // threads change the subscriptions.
                    return new List<string>(lobjKeys);
                }
                return new List<string>();
            }
        }
    }
}
