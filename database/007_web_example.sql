-- The web example's user (README, stubs/PlusWeb): webtech/web123 at the back end's location Attleboro of jurisdiction
-- 1 (Florida), given menu function 1. Top-level menu rows hold parentid 0, the root both cListMgr (a NULL read as -1)
-- and cSessionUser.BuildSiteMenuHTML (root 0) read; Admin needs function 2, which the user is not given.
SET ROLE plus;
SET search_path = dbo;

INSERT INTO jurisdiction (jurisdictionid, description, name, warningdays, passwordexpiredays)
  VALUES (1, 'Florida', 'Florida', 10, 90) ON CONFLICT DO NOTHING;
INSERT INTO location (name, jurisdictionid) SELECT 'Attleboro', 1 WHERE NOT EXISTS (SELECT 1 FROM location WHERE name = 'Attleboro');
INSERT INTO webuser (username, password, active, firstname, lastname, emailaddress, brandid)
  SELECT 'webtech', 'web123', true, 'Wendy', 'Tech', 'webtech@example.org', 1 WHERE NOT EXISTS (SELECT 1 FROM webuser WHERE username = 'webtech');
INSERT INTO webuserlocationxref (webuserid, locationid, defaultlocation)
  SELECT w.webuserid, l.locationid, true FROM webuser w, location l WHERE w.username = 'webtech' AND l.name = 'Attleboro'
  ON CONFLICT DO NOTHING;
INSERT INTO webuserfunction (webuserid, functionid, functioncode) SELECT webuserid, 1, 'CLIENTS' FROM webuser WHERE username = 'webtech'
  ON CONFLICT DO NOTHING;
INSERT INTO sitemenu (text, navigateurl, linktarget, ordernum, parentid, functionid)
  SELECT t.text, t.url, '_self', t.ordernum, 0, t.functionid FROM (VALUES ('Clients', '~/Clients/List.aspx', 1, NULL), ('Admin', '~/Admin/Users.aspx', 2, 2))
    AS t(text, url, ordernum, functionid) WHERE NOT EXISTS (SELECT 1 FROM sitemenu m WHERE m.text = t.text);
INSERT INTO sitemenu (text, navigateurl, linktarget, ordernum, parentid, functionid)
  SELECT 'Client Search', '~/Clients/Search.aspx', '_self', 1, m.sitemenuid, 1 FROM sitemenu m
  WHERE m.text = 'Clients' AND NOT EXISTS (SELECT 1 FROM sitemenu WHERE text = 'Client Search');
