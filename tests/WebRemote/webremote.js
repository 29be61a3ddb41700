// Die Web-Fernbedienung der Laufzeit in Debians Chromium (playwright-core): die Startseite des HTTP-Servers,
// die Anmeldung (login.js), Bild 1 mit den Werten der Laufzeit (Feld 2: GR 7 PV 200) und ein Wert, der im
// Eingabefeld 4 (GR 7 PV 201) über den Ziffernblock eingegeben wird und als UPDATEPV der Laufzeit zurückkommt.
// node webremote.js [URL] [Benutzer] [Passwort] [Wert]    (README: "Its servers"); das Bild der Seite am Ende: /tmp/webremote.png
const { chromium } = require('playwright-core');
const [url = 'http://127.0.0.1:20181/', benutzer = 'admin', passwort = '<DEFAULT-PASSWORD>', wert = '321'] = process.argv.slice(2);

(async () => {
  const browser = await chromium.launch({ executablePath: '/usr/bin/chromium', args: ['--no-sandbox', '--disable-gpu', '--disable-quic', '--no-first-run',
    '--disable-background-networking', '--disable-component-update', '--disable-sync'] });
  try {
    const seite = await browser.newPage();
    seite.on('pageerror', e => console.log('Fehler der Seite: ' + e.message));
    await seite.goto(url);
    await seite.fill('#username', benutzer);
    await seite.fill('#password', passwort);
    await seite.click('#submit');
    await seite.waitForURL(/bild_001\.html\?sessionid=/, { timeout: 15000 });
    await seite.waitForFunction(() => fieldList[2].pvAdr.wert != 0, null, { timeout: 15000 });
    console.log('Bild 1: GR 7 PV 200 = ' + await seite.evaluate(() => fieldList[2].pvAdr.wert));
    await seite.click('#Feld_4 canvas');
    await seite.fill('#txtValue', wert);
    await seite.press('#txtValue', 'Enter');
    await seite.waitForFunction(w => fieldList[4].pvAdr.wert == w, wert, { timeout: 15000 });
    console.log('eingegeben: GR 7 PV 201 = ' + await seite.evaluate(() => fieldList[4].pvAdr.wert));
    await seite.screenshot({ path: require('path').join(require('os').tmpdir(), 'webremote.png') });
  } finally {
    await browser.close();
  }
})().catch(e => { console.log(e.message); process.exit(1); });
