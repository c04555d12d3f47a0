/*
 * Defines the contract a catalogue component offers its host: settings queries, setters for
 * customer, vehicle and button data, start and close calls, and events for the host, one of which
 * hands over ProcessContent.
 */
using NewCatalogue.Desktop.Interfaces.DataStructures;
using System.Collections.Generic;

namespace NewCatalogue.Desktop.Interfaces
{
    /// <summary>
    /// Handler type for ProcessContentTakenOver; the positions arrive in
    /// eventArgs.NCProcessContent.
    /// </summary>
    public delegate void ProcessContentTakenOverEventHandlerDelegate(object sender, ProcessContentTakenOverEventArgs eventArgs);

    public interface ICatalogueManager
    {
        event System.EventHandler ApplicationStarted;
        event System.EventHandler ApplicationClosed;
        event ProcessContentTakenOverEventHandlerDelegate ProcessContentTakenOver;

        /// <summary>
        /// Gibt an, wieviele Arbeitswerte für eine Stunde in diesem EPC-Katalog
        /// verwendet werden.
        /// </summary>
        int LabourValuesPerHour();

        int TaxValue();

        List<KindOfWorkSettings> KindOfWork();

        void SetInterfaceData(InterfaceData data);

        /// <summary>
        /// Takes the same InterfaceData as SetInterfaceData, plus ExtendedParameters.
        /// </summary>
        void SetExtendedInterfaceData(InterfaceData data, ExtendedParameters extendedParameters);

        void SetKBA(string KBA);

        void SetKtypNr(int KTypNr);

        void SetATNatcode(string Natcode);

        void SetCHTyp(string CHTyp);

        void SetButtonText(string Name);

        void SetButtonVisibility(bool visible);

        void StartApplication();

        void CloseApplication();

        void SetNtypNr(int NTypNr);

        void StartKatalogKTypNr(string sKTypNr);
    }
}
