-- The tables and columns that the pages read. The pages read every text column with GetString,
-- which fails on NULL, so text columns default to ''. Dates are text, DD.MM.YYYY or '' for none.
CREATE TABLE login9 (text text DEFAULT '', parent text DEFAULT '', key text DEFAULT '',
    viv boolean DEFAULT true, ispolyes boolean DEFAULT true, usv numeric DEFAULT 0, nono numeric DEFAULT 0);
CREATE TABLE login10 (usv numeric, text text DEFAULT '', kl boolean DEFAULT true);
CREATE TABLE usebases (nono numeric, nn numeric, naim text DEFAULT '', vib boolean DEFAULT true);
CREATE TABLE rekv (nn numeric, naim text DEFAULT '', pre1 text DEFAULT '', pre2 text DEFAULT '',
    pre3 text DEFAULT '', pos1 text DEFAULT '', pos2 text DEFAULT '', pos3 text DEFAULT '');
CREATE TABLE nast (fstream boolean DEFAULT false);

CREATE TABLE vx (nom numeric, org numeric, period numeric DEFAULT 0, ktr boolean DEFAULT false,
    nmestonah text DEFAULT '', datt0 text DEFAULT '', nosit text DEFAULT '', tip text DEFAULT '',
    otpr text DEFAULT '', nish text DEFAULT '', datish0 text DEFAULT '', pol text DEFAULT '',
    tema text DEFAULT '', dapo0 text DEFAULT '', dresol0 text DEFAULT '', nashin text DEFAULT '',
    nashdat0 text DEFAULT '', dkk0 text DEFAULT '', dsnk0 text DEFAULT '', otmet text DEFAULT '',
    mestonah text DEFAULT '', dop1 text DEFAULT '', dop2 text DEFAULT '', dop3 text DEFAULT '',
    dop4 text DEFAULT '', dop5 text DEFAULT '', dop6 text DEFAULT '', foto2 text DEFAULT '',
    pop1 text DEFAULT '', pop2 text DEFAULT '', pop3 text DEFAULT '', pop4 text DEFAULT '', pop5 text DEFAULT '',
    otvall text DEFAULT '', otvall1 text DEFAULT '', otvall2 text DEFAULT '', otvall3 text DEFAULT '');

CREATE TABLE ish (nomis numeric, org numeric, period numeric DEFAULT 0, kon boolean DEFAULT false,
    nmestonah text DEFAULT '', blank text DEFAULT '', datt0 text DEFAULT '', vxnom text DEFAULT '',
    dvxo0 text DEFAULT '', nosit text DEFAULT '', tip text DEFAULT '', pol text DEFAULT '',
    doppol1 text DEFAULT '', doppol2 text DEFAULT '', doppol3 text DEFAULT '', doppol4 text DEFAULT '',
    nvxpol text DEFAULT '', dpol0 text DEFAULT '', otprav text DEFAULT '', ispol text DEFAULT '',
    namdok text DEFAULT '', tema text DEFAULT '', mestonah text DEFAULT '', dsk0 text DEFAULT '',
    datisp0 text DEFAULT '', dop1 text DEFAULT '', dop2 text DEFAULT '', dop3 text DEFAULT '',
    dop4 text DEFAULT '', dop5 text DEFAULT '', dop6 text DEFAULT '', foto2 text DEFAULT '',
    pop1 text DEFAULT '', pop2 text DEFAULT '', pop3 text DEFAULT '', pop4 text DEFAULT '', pop5 text DEFAULT '');

CREATE TABLE vnu (nomis numeric, org numeric, period numeric DEFAULT 0, kon boolean DEFAULT false,
    nmestonah text DEFAULT '', datt0 text DEFAULT '', vxnom text DEFAULT '', tip text DEFAULT '',
    pol text DEFAULT '', poluch text DEFAULT '', otprav text DEFAULT '', ispol text DEFAULT '',
    dapo0 text DEFAULT '', nosit text DEFAULT '', tema text DEFAULT '', mestonah text DEFAULT '',
    dsk0 text DEFAULT '', datisp0 text DEFAULT '', dop1 text DEFAULT '', dop2 text DEFAULT '',
    dop3 text DEFAULT '', dop4 text DEFAULT '', dop5 text DEFAULT '', dop6 text DEFAULT '', foto2 text DEFAULT '',
    pop1 text DEFAULT '', pop2 text DEFAULT '', pop3 text DEFAULT '', pop4 text DEFAULT '', pop5 text DEFAULT '',
    otvall text DEFAULT '', otvall1 text DEFAULT '', otvall2 text DEFAULT '', otvall3 text DEFAULT '');

-- Files of a document: nnreg (or nomm) is the document's number, the name is put, pdf or foto1.
CREATE TABLE fotvx (dopn numeric, nnreg numeric, put text DEFAULT '', foto0 bytea);
CREATE TABLE fotis (dopn numeric, nnreg numeric, put text DEFAULT '', foto0 bytea);
CREATE TABLE fotvnu (dopn numeric, nnreg numeric, put text DEFAULT '', foto0 bytea);
CREATE TABLE vxpril (nono numeric, nomm numeric, pdf text DEFAULT '', foto0 bytea);
CREATE TABLE vnpril (nono numeric, nomm numeric, pdf text DEFAULT '', foto0 bytea);
CREATE TABLE avxof (dopn numeric, nnreg numeric, foto1 text DEFAULT '', foto0 bytea);
CREATE TABLE aisof (dopn numeric, nnreg numeric, foto1 text DEFAULT '', foto0 bytea);
CREATE TABLE avnof (dopn numeric, nnreg numeric, foto1 text DEFAULT '', foto0 bytea);
-- The bytes of the document's own file, whose name is foto2 in vx, ish or vnu.
CREATE TABLE filevx (nom numeric, foto0 bytea);
CREATE TABLE fileis (nomis numeric, foto0 bytea);
CREATE TABLE filevnu (nomis numeric, foto0 bytea);
