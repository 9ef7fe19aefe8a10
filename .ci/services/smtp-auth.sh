# Sourced by .ci/run: starts a second SMTP test server (maildev, installed by .ci/install/smtp.sh) that takes mail only
# with the login $SMTP_AUTH_TEST_USER / $SMTP_AUTH_TEST_PASS, SMTP port $SMTP_AUTH_TEST_PORT (2526), REST/web port
# $SMTP_AUTH_TEST_WEB_PORT (2581), and waits until both answer. The notifications test (tests/AppletHost.Tests) sends to it.
export SMTP_AUTH_TEST_PORT=${SMTP_AUTH_TEST_PORT:-2526}
export SMTP_AUTH_TEST_WEB_PORT=${SMTP_AUTH_TEST_WEB_PORT:-2581}
export SMTP_AUTH_TEST_USER=${SMTP_AUTH_TEST_USER:-notify}
export SMTP_AUTH_TEST_PASS=${SMTP_AUTH_TEST_PASS:-Notify#2026}
node .tools/maildev/node_modules/.bin/maildev --ip 127.0.0.1 --web-ip 127.0.0.1 -s "$SMTP_AUTH_TEST_PORT" -w "$SMTP_AUTH_TEST_WEB_PORT" \
  --incoming-user "$SMTP_AUTH_TEST_USER" --incoming-pass "$SMTP_AUTH_TEST_PASS" --silent >/tmp/maildev-auth.log 2>&1 &
for _i in $(seq 1 60); do
  if (exec 3<>/dev/tcp/127.0.0.1/$SMTP_AUTH_TEST_PORT) 2>/dev/null && (exec 3<>/dev/tcp/127.0.0.1/$SMTP_AUTH_TEST_WEB_PORT) 2>/dev/null; then break; fi
  sleep 0.5
done
