/*
 * Holds calls into the page until the application has started, then orders them. Synchronous calls
 * are queued per key and run one at a time for that key: a call starts only when no earlier call
 * with that key is marked running, and the next one starts when OnSynchronousMethodFinished
 * reports the key done. Asynchronous calls are only held back until start, then run in
 * registration order. OnApplicationStarted runs the held asynchronous calls first, then the first
 * queued call of each key.
 */
using System;
using System.Collections.Generic;

namespace NewCatalogue.Desktop.CatalogueModule.NCCommunication.DesktopToNC
{
    public class JavaScriptCallsSynchronizer
    {
        private Dictionary<string, Queue<Action>> _synchronousMethodsToCall;
        /// <summary>
        /// Marks, per key, the action that has started and not yet been reported finished. While a
        /// key is present here, new calls for it only queue.
        /// </summary>
        private Dictionary<string, Action> _currentlyRunningSynchronousActions;

        private List<Action> _asynchronousMethodsToCall;
        private bool _applicationStarted;
        private object _lockingObject;

        long _timestamp;

        public JavaScriptCallsSynchronizer()
        {
            _lockingObject = new object();
            _timestamp = DateTime.Now.Ticks;
            _applicationStarted = false;
            _asynchronousMethodsToCall = new List<Action>();
            _currentlyRunningSynchronousActions = new Dictionary<string, Action>();
            _synchronousMethodsToCall = new Dictionary<string, Queue<Action>>();
        }

        public void OnApplicationStarted()
        {
            // The flag is set before draining, so an asynchronous call registered while the held
            // calls run executes directly instead of being added to the list being iterated.
            _applicationStarted = true;
            RunAsynchronousMethods();
            RunFirstSynchronousMethodsFromEachQueue();
        }

        public void OnSynchronousMethodFinished(string synchronizationKey)
        {
            _currentlyRunningSynchronousActions.Remove(synchronizationKey);
            // Remove on an unknown key does nothing, but this lookup then throws
            // KeyNotFoundException.
            if (_synchronousMethodsToCall[synchronizationKey].Count > 0)
            {
                RunSynchronousMethodFromQueue(synchronizationKey);
            }
        }

        public void RegisterSynchronousMethodCall(string synchronizationKey, Action action)
        {
            if (!_synchronousMethodsToCall.ContainsKey(synchronizationKey))
            {
                _synchronousMethodsToCall.Add(synchronizationKey, new Queue<Action>());
            }
            _synchronousMethodsToCall[synchronizationKey].Enqueue(action);
            // Example: with SetType and then CreateCart registered under one key before start,
            // OnApplicationStarted runs SetType, and CreateCart waits until
            // OnSynchronousMethodFinished is called with that key. Nothing here times out a
            // running action.
            if (_applicationStarted && !_currentlyRunningSynchronousActions.ContainsKey(synchronizationKey))
            {
                RunSynchronousMethodFromQueue(synchronizationKey);
            }
        }

        /// <summary>
        /// Invoked asynchronous methods will be executed asynchronously while the application is starting.
        /// They all will be executed without any synchronizations, and in the order in which they were called.
        /// </summary>
        public void RegisterAsynchronousMethodCall(Action action)
        {
            // After start, the action runs immediately on the caller's thread instead of being
            // stored.
            if (_applicationStarted)
            {
                action();
            }
            else
            {
                _asynchronousMethodsToCall.Add(action);
            }
        }

        private void RunSynchronousMethodFromQueue(string synchronizationKey)
        {
            if (_synchronousMethodsToCall[synchronizationKey].Count < 1)
            {
                return;
            }

            var action = _synchronousMethodsToCall[synchronizationKey].Dequeue();
            // The key is marked running before the action is invoked, so a registration made
            // during the action queues instead of starting a second one. Add throws
            // ArgumentException if the key is already marked, which happens when
            // OnApplicationStarted runs again while one call for a key is running and another is
            // queued.
            _currentlyRunningSynchronousActions.Add(synchronizationKey, action);
            action();
        }

        private void RunFirstSynchronousMethodsFromEachQueue()
        {
            foreach (string key in _synchronousMethodsToCall.Keys)
            {
                RunSynchronousMethodFromQueue(key);
            }
        }

        private void RunAsynchronousMethods()
        {
            foreach (var method in _asynchronousMethodsToCall)
            {
                method();
            }
            // Cleared after the loop so the actions run here are not run again on a later start.
            _asynchronousMethodsToCall.Clear();
        }
    }
}
