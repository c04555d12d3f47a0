/*
 * Implements ICatalogueManager without any real catalogue, so each call is only reported.
 * HandleCall builds a timestamped message naming the method and its arguments. Depending on the
 * two constructor flags, it appends that message to the log file, shows it in a message box, or
 * both. Query methods return an empty list or zero. StartApplication and CloseApplication raise
 * their events after reporting, while ProcessContentTakenOver is never raised here.
 */
using NewCatalogue.Desktop.Interfaces;
using NewCatalogue.Desktop.Interfaces.DataStructures;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;

namespace NewCatalogue.Desktop.CatalogueModule
{
    public class DummyCatalogueManager : ICatalogueManager
    {
        /// <summary>
        /// Both flags are fixed at construction; when both are false the calls leave no trace at
        /// all.
        /// </summary>
        private bool _writeToLog;
        private bool _showMessageBoxes;
        /// <summary>
        /// File.AppendAllText creates the file if it is missing, but its folder must already exist
        /// or the write throws.
        /// </summary>
        private string _logFilePath;

        public DummyCatalogueManager(bool writeToLog, bool showMessageBoxes, string logFilePath)
        {
            _writeToLog = writeToLog;
            _showMessageBoxes = showMessageBoxes;
            _logFilePath = logFilePath;
        }

        public event EventHandler ApplicationStarted;
        public event EventHandler ApplicationClosed;
        public event ProcessContentTakenOverEventHandlerDelegate ProcessContentTakenOver;

        public void CloseApplication()
        {
            HandleCall(nameof(CloseApplication), "");
            // The event is raised after the call is reported; with no subscribers, the
            // null-conditional call skips it.
            ApplicationClosed?.Invoke(this, EventArgs.Empty);
        }

        public List<KindOfWorkSettings> KindOfWork()
        {
            HandleCall(nameof(KindOfWork), "");
            // A new empty list is created on every call, so a caller that changes it does not
            // affect later results.
            return new List<KindOfWorkSettings>();
        }

        public int LabourValuesPerHour()
        {
            HandleCall(nameof(LabourValuesPerHour), "");
            return 0;
        }

        public void SetATNatcode(string Natcode)
        {
            HandleCall(nameof(SetATNatcode), $"Natcode: {Natcode}");
        }

        public void SetButtonText(string Name)
        {
            HandleCall(nameof(SetButtonText), $"ButtonText: {Name}");
        }

        public void SetButtonVisibility(bool visible)
        {
            HandleCall(nameof(SetButtonVisibility), $"ButtonVisibility: {visible.ToString()}");
        }

        public void SetCHTyp(string CHTyp)
        {
            HandleCall(nameof(SetCHTyp), $"CHTyp: {CHTyp}");
        }

        public void SetInterfaceData(InterfaceData data)
        {
            // The data is serialized with Newtonsoft, so the message shows all of its public
            // members; a null argument appears as "null".
            HandleCall(nameof(SetInterfaceData), $"InterfaceData: {JsonConvert.SerializeObject(data)}");
        }

        public void SetKBA(string KBA)
        {
            HandleCall(nameof(SetKBA), $"KBA: {KBA}");
        }

        public void SetKtypNr(int KTypNr)
        {
            HandleCall(nameof(SetKtypNr), $"KTypNr: {KTypNr.ToString()}");
        }

        public void SetNtypNr(int NTypNr)
        {
            HandleCall(nameof(SetNtypNr), $"SetNtypNr: {NTypNr.ToString()}");
        }

        public void StartApplication()
        {
            HandleCall(nameof(StartApplication), "");
            ApplicationStarted?.Invoke(this, EventArgs.Empty);
        }

        public void StartKatalogKTypNr(string sKTypNr)
        {
            HandleCall(nameof(StartKatalogKTypNr), $"sKTypNr: {sKTypNr.ToString()}");
        }


        public int TaxValue()
        {
            HandleCall(nameof(TaxValue), "");
            return 0;
        }

        private void HandleCall(string methodName, string parameters)
        {
            // DateTime.Now is formatted with the current culture; a typical message reads "… -
            // Method: SetKBA called, parameters KBA: 123."
            var message = $"{DateTime.Now} - Method: {methodName} called, parameters {parameters}.";
            if (_writeToLog)
            {
                // The log entry is written before the message box, so it exists even while the box
                // is still open.
                WriteToLog(message);
            }

            if (_showMessageBoxes)
            {
                MessageBox.Show(message);
            }
        }

        private void WriteToLog(string message)
        {
            // The message itself has no line break; the separator appended next adds two blank
            // lines, a dashed rule and two more blank lines between entries.
            File.AppendAllText(_logFilePath, message);
            var lineSeparate = Environment.NewLine + Environment.NewLine +
                "----------------------------------------------------------------------------------------------------" +
                    Environment.NewLine + Environment.NewLine;
            File.AppendAllText(_logFilePath, lineSeparate);
        }

        public void SetExtendedInterfaceData(InterfaceData data, ExtendedParameters extendedParameters)
        {
            throw new NotSupportedException();
        }
    }
}
