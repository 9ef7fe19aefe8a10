# Sourced by .ci/run: starts the SMTP test server (maildev) on 127.0.0.1, SMTP port $SMTP_TEST_PORT (2525),
# REST/web port $SMTP_TEST_WEB_PORT (2580), and waits until both answer. The mailer (006) tests read these variables.
export SMTP_TEST_PORT=${SMTP_TEST_PORT:-2525}
export SMTP_TEST_WEB_PORT=${SMTP_TEST_WEB_PORT:-2580}
node .tools/maildev/node_modules/.bin/maildev --ip 127.0.0.1 --web-ip 127.0.0.1 -s "$SMTP_TEST_PORT" -w "$SMTP_TEST_WEB_PORT" --silent >/tmp/maildev.log 2>&1 &
for _i in $(seq 1 60); do
  if (exec 3<>/dev/tcp/127.0.0.1/$SMTP_TEST_PORT) 2>/dev/null && (exec 3<>/dev/tcp/127.0.0.1/$SMTP_TEST_WEB_PORT) 2>/dev/null; then break; fi
  sleep 0.5
done
