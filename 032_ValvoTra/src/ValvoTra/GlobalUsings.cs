// Die Sprachen der Texte sind die von JalneLia (001), die auch die Excel-Ein- und -Ausgabe nutzt.
global using Lang = JalneLia.JalneLia.Lang;
// Feld und Skala standen früher im Namensraum CWObjParameter; einige Stellen nennen ihn noch.
global using CWObjParameter = ValvoTra;
