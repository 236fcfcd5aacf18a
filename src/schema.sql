-- The tables that OdbcDatabase reads in LoadDossierSummary, LoadLoanApplication,
-- LoadPersonDetails, LoadAddress, LoadLink and LoadFile.
CREATE TABLE aanvraag (
    id INTEGER PRIMARY KEY,
    omschrijving VARCHAR(255),
    status INTEGER,
    afgeslotenDoor INTEGER,
    acceptantWorkflowgroep INTEGER,
    dossierVerantwoordelijkeWorkflowgroep INTEGER,
    bronvermelding INTEGER,
    aanbrengerPersoon INTEGER,
    aanbrengerOrganisatie INTEGER,
    offertenummer VARCHAR(255),
    aanvraagVerzonden VARCHAR(255),
    aanvraagVerzondenDefinitief BOOLEAN,
    uitbetalingsdatum VARCHAR(255),
    uitbetalingsdatumDefinitief BOOLEAN,
    akkoordBank VARCHAR(255),
    contractOntvangen VARCHAR(255),
    stukkenOpgevraagd VARCHAR(255),
    contractVerzondenNaarKlant VARCHAR(255),
    stukkenCompleet VARCHAR(255),
    contractGetekendRetour VARCHAR(255),
    getekendContractNaarMaatschappij VARCHAR(255),
    contractVervaldatum VARCHAR(255),
    financieringsdoel VARCHAR(255),
    maatschappij INTEGER,
    inkoopVia INTEGER,
    gewenstbedrag DECIMAL(15,4),
    gewenstMaandbedrag DECIMAL(15,4),
    aantalKinderen INTEGER,
    toelichting VARCHAR(255),
    artikel INTEGER,
    codeprovisiemijtype VARCHAR(255),
    contractnummer VARCHAR(255),
    leenbedrag DECIMAL(15,4),
    depot DECIMAL(15,4),
    blokkade BOOLEAN,
    inlossaldo DECIMAL(15,4),
    uitTeBetalen DECIMAL(15,4),
    termijnbedrag DECIMAL(15,4),
    percentageDoorlopendKrediet DECIMAL(15,4),
    aflossingsvrij DECIMAL(15,4),
    nominaleMaandrente DECIMAL(15,4),
    effectieveJaarrente DECIMAL(15,4),
    kredietvergoeding INTEGER,
    totaleKredietsom DECIMAL(15,4),
    theoretischeLooptijd INTEGER,
    theoretischeEinddatum VARCHAR(255),
    uitbetalingLand VARCHAR(255),
    uitbetalingBank VARCHAR(255),
    uitbetalingRekeningnummer VARCHAR(255),
    uitbetalingBicnummer VARCHAR(255),
    uitbetalingIbannummer VARCHAR(255),
    toonindigimap BOOLEAN,
    gearchiveerd BOOLEAN
);

CREATE TABLE persoon (
    id INTEGER PRIMARY KEY,
    geslacht VARCHAR(10),
    initialen VARCHAR(20),
    titel VARCHAR(20),
    voornaam VARCHAR(100),
    tussenvoegsel VARCHAR(20),
    achternaam VARCHAR(100),
    bsn VARCHAR(20),
    geboortedatum VARCHAR(10),
    burgerlijkestaat VARCHAR(50)
);

CREATE TABLE adres (
    persoon_id INTEGER NOT NULL,
    straat VARCHAR(100),
    huisnummer VARCHAR(20),
    postcode VARCHAR(10),
    woonplaats VARCHAR(100)
);

CREATE TABLE link (
    persoon_id INTEGER NOT NULL,
    naam VARCHAR(255),
    soort VARCHAR(50)
);

CREATE TABLE bestand (
    persoon_id INTEGER NOT NULL,
    naam VARCHAR(255),
    soort VARCHAR(50)
);
